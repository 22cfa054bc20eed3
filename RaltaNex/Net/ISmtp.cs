/*
 * Declares the sending contract. Connect, SendMail and Disconnect return ints. Settable properties
 * carry timeout, port, credentials, copy and reply addresses, character set, priority, format,
 * authentication and a from-file flag.
 */
using System.Collections;

namespace RaltaNex.Net
{
	/// <summary>
	/// Provides the interace for SMTP Class.
	/// </summary>
	public interface ISmtp
	{
		int Connect(string ServerAddress);
		int SendMail(string RecipientAddress,string FromAddress,string Subject,string Message);
		int  Disconnect();
		int TimeOut
		{
			get;
			set;
		}
		string  UserName
		{
			get;
			set;
		}
		string  Password
		{
			get;
			set;
		}
		string  CCAddress
		{
			get;
			set;
		}
		string  BCCAddress
		{
			get;
			set;
		}
		int  PortNumber
		{
			get;
			set;
		}
		string  ReplyAddress
		{
			get;
			set;
		}
		string  CharSet
		{
			get;
			set;
		}
		SmtpPriority PriorityValue
		{
			get;
			set;
		}
		SmtpMessageType MessageTypeValue
		{
			get;
			set;
		}
		SmtpAuthenticationType Authenticationtype
		{
			get;
			set;
		}
		bool MessageFromFile
		{
			get;
			set;
		}
		/// <summary>
		/// Attachments and dispositions are plain ArrayLists, so the interface does not check what
		/// type their elements are.
		/// </summary>
		ArrayList AttachmentsList
		{
			get;
			set;
		}
		ArrayList DispositionList
		{
			get;
			set;
		}
	}
}
