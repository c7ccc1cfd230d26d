namespace Tits.Function
{
	/// <summary>
	/// TitleClass の戻り値
	/// </summary>
	public static class ErrorCode
	{
		/// <summary> 成功 </summary>
		public const int SUCCESS = 0;
	}
}
