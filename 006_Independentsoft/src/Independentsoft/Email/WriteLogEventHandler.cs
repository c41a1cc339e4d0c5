namespace Independentsoft.Email
{
	public delegate void WriteLogEventHandler(object sender, WriteLogEventArgs e);
}
