namespace DotNetDialogs
{
	/// <summary>
	/// GUI prompt numbers of the Connection Manager dialog, read with OdbcUtils.GetGUIString
	/// from the ErrorMessages table (ErrorClass 'GUI', ErrorType 'PRP').
	/// </summary>
	public enum CN_STRING
	{
		CN_CONNECTION_MANAGER = 35200,
		CN_USE = 35201,
		CN_CANCEL = 35202,
		CN_HELP = 35203
	}
}
