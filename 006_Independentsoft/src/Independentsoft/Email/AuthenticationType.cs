namespace Independentsoft.Email
{
	/// <summary>
	/// How a client logs in; None sends the user name and password as plain commands.
	/// </summary>
	public enum AuthenticationType
	{
		None,
		Login,
		Plain,
		CramMD5,
		Ntlm,
		Anonymous,
		Auto
	}
}
