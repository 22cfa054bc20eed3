/*
 * Declares the receiving contract. Port, overwrite and leave-copy options are settable, and the
 * message details are read-only. Integer-returning operations sign on, read a numbered message
 * given an attachment path, delete, reset and sign off.
 */
namespace RaltaNex.Net
{
	/// <summary>
	/// Provides the interace for POP3 Class.
	/// </summary>
	public interface IPop3
	{
		int PortNumber
		{	
			get;
			set;
		}
		int MessageSize
		{
			get;
		}
		int NoOfMessages{
			get;
		}
		string  ToAddress
		{
			get;
		}
		string CcAddress
		{
			get;
		}
		string  FromAddress
		{
			get;
		}
		string  SentDate
		{
			get;
		}
		/// <summary>
		/// Attachments are exposed as a single string rather than a collection.
		/// </summary>
		string Attachments
		{
			get;
		}
		bool Overwrite
		{
			get;
			set;
		}
		string  Subject
		{
			get;
		}
		string  PlainBody
		{
			get;
		}
		string  HTMLBody
		{
			get;
		}
		string  Priority
		{
			get;
		}
		bool LeaveCopyOnServer
		{
			get;
			set;
		}
		int SignOn(string ServerAddress, string UserName, string Password);
		int SignOff();
		int ReadMessage(int MessageNumber, string PathForAttachments);
		int DeleteMessage(int MessageNumber);
		int Reset();
	}
}
