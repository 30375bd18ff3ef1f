namespace Resizer
{
	/// <summary>
	/// 高さ・横幅の指定方法
	/// </summary>
	public enum InHeightWidth
	{
		Non = 0,
		HeightOnly = 1,
		WidthOnly = 2,
		/// <summary>
		/// Both equals HeightOnly and WidthOnly combined: 1 | 2 = 3.
		/// </summary>
		Both = 3,
	}
} // namespace Resizer
