namespace RaltaNex.Net
{
	/// <summary>
	/// Specifies the server's authentication requirement, if any. 
	/// </summary>
	public enum SmtpAuthenticationType
	{
		/// <summary>
		/// Indicates the server requires no authentication. 
		/// </summary>
		NoAuthentication=0,
		/// <summary>
		/// Indicates the server requires basic authentication. 
		/// </summary>
		Basic=1,
	}

	/// <summary>
	/// Specifies the message type of the SMTP message.
	/// </summary>
	public enum SmtpMessageType
	{
		/// <summary>
		/// Indicates the message type is plain text. 
		/// </summary>
		PlainText=0,
		/// <summary>
		/// Indicates the message type is HTML. 
		/// </summary>
		Html=1,
	}

	/// <summary>
	/// Specifies the priority of an SMTP message. 
	/// </summary>
	public enum SmtpPriority
	{

		/// <summary>
		/// Specifies that the SMTP messages priority is high.
		/// </summary>
		High=1,
		/// <summary>
		/// Specifies that the SMTP messages priority is normal.
		/// </summary>
		Normal=3,
		/// <summary>
		/// Specifies that the SMTP messages priority is low. 
		/// </summary>
		Low=5,
	}
}
