/*
 * Sends email by speaking SMTP directly over a TCP socket. Connect resolves the server, reads the
 * 220 greeting and greets with HELO; when authentication is chosen it instead uses EHLO, STARTTLS,
 * a TLS handshake, a second EHLO and AUTH LOGIN, then marks the object connected. SendMail parses
 * the recipient lists and prepares plain text or HTML, optionally loaded from a file, with local
 * images rewritten to cid: references and embedded. It then calls Send, which issues MAIL FROM,
 * one RCPT TO per address and DATA; MIMEData builds the headers, the nested multipart parts and
 * the base64 attachments. All traffic goes through SocketSend, SocketDataSend and Receive, which
 * switch to the TLS stream once it exists. Connect must come before SendMail and Disconnect, and
 * after a failed step Send closes the socket and reconnects so the next SendMail can still run.
 */
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Text;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Threading;

namespace RaltaNex.Net
{
	/// <summary>
	/// Summary description for SMTP
	/// </summary>
	public class Smtp : ISmtp
	{
		/// <summary>
		/// Send results are compared against this value, and MIMEData also treats a priority equal
		/// to it as a signal to leave out the X-Priority headers.
		/// </summary>
		private const int SOCKET_ERROR							= -1;
		/// <summary>
		/// Reply codes that Receive results are checked against: 220 for the greeting and the
		/// STARTTLS go-ahead, 250 for HELO, EHLO, MAIL, RCPT and end of data, and 354 for the
		/// go-ahead after DATA.
		/// </summary>
		private const int WEBMAIL_CONNECTION_OK					= 220;
		private const int WEBMAIL_HELO_MAIL_OR_RCPT_COMMAND_SUCCESS	= 250;
		private const int WEBMAIL_DATA_COMMAND_SUCCESS			= 354;



		/// <summary>
		/// Result codes handed back to callers: 0 means success and every other value is a failure
		/// that callers compare by number.
		/// </summary>
		private const int SMTP_ERROR_EVALUATION_PERIOD_EXPIRED	= -1; // The evaluation period has been expired. Please buy the product file for further use
		private const int SMTP_ERROR_SUCCESS	= 0;
		private const int SMTP_ERROR_SOCKET_CREATION_FAILED		= 1; // Connection Failed
		private const int SMTP_ERROR_FAILED_TO_CANCEL_BLOCKINGCALL	= 2; // Cancelling the blocking call just before the callback function failed
		private const int SMTP_ERROR_CONNECTION_FAILED			= 3; // Connection to the server failed
		private const int SMTP_ERROR_HELO_COMMAND_FAILED		= 4; // Helo command to the server failed
		private const int SMTP_ERROR_BADFILE_OR_BADPATH			= 5; // Bad file in the specified path
		private const int SMTP_ERROR_MAIL_COMMAND_FAILED		= 6; // Mail command (Specifying From address in the mail box) to the server failed																					  
		private const int SMTP_ERROR_RCPT_COMMAND_FAILED		= 7; // Rcpt command (Specifying To address in the mail box) to the server failed
		private const int SMTP_ERROR_DATA_COMMAND_FAILED		= 8; // Command to indicate that server to initilize for receiving message body failed
		private const int SMTP_ERROR_FAILED_TO_CLEAR_ATTACHMENTS	= 9; // Failed to clear list of attachments
		private const int SMTP_ERROR_QUIT_COMMAND_FAILED		= 10; // Command to quit failed
		private const int SMTP_ERROR_HEADER_ALREADY_EXIST		= 11; // Header already exists
		private const int SMTP_ERROR_DELETING_NON_EXISTING_HEADER	= 12; // Deleting a non existing header
		private const int SMTP_ERROR_ACCESS_DENIED_TO_DELETE_FILE	= 13; // Access denied to delete file
		private const int SMTP_ERROR_REQUIRED_INPUT_EMPTY		= 14; // Required input to this function is empty
		private const int SMTP_ERROR_MEMORY_EXCEPTION			= 15; // Memory exception
		private const int SMTP_ERROR_INVALID_INPUT				= 16; // Invalid input to the function
		private const int SMTP_ERROR_NETWORK_ERROR				= 17; // Network error
		private const int SMTP_ERROR_NOT_YET_CONNECTED_TO_SERVER= 18; // Connect to the mail server, before calling this function
		private const int SMTP_ERROR_FAILED_TO_GET_CURRENT_ITEM	= 19; // Failed to get current item in the collection list, Either the list is empty or the control does not point to a valid item
		private const int SMTP_ERROR_INVALID_EMAIL_INPUT			= 20; // Invalid email input
		private const int SMTP_ERROR_UNKNOWN_ERROR				= 21; // Unknown error
		private const int SMTP_ERROR_AUTH_COMMAND_FAILED		= 22; // AUTH command failed
		/// <summary>
		/// These codes lack the SMTP_ERROR prefix but are returned the same way; the constructor
		/// also uses SMTP_MESSAGE_BODY_NOT_SET, whose value is 25, as the default port.
		/// </summary>
		private const int SMTP_FAILED_TO_RENAME_FILE			= 23;
		private const int SMTP_AUTHENTICATION_INFORMATION_NOT_SET	= 24;
		private const int SMTP_MESSAGE_BODY_NOT_SET				= 25;
		private const int SMTP_DISPOSITION_LIST_NOT_SET_CORRECTLY	= 26;

		/// <summary>
		/// Private Members
		/// </summary>
		private string		servadd;
		private string		ccaddress;
		private string		bccaddress;
		private string		username;
		private string		password;
		private int			portnumber;
		private string		replyaddress;
		private int			priority;
		private string		charset;
		private int			messagetype;
		/// <summary>
		/// Attachment file paths, read through ToString; MIMEData takes the extension from the text
		/// after the last dot and the file name from the text after the last backslash.
		/// </summary>
		private ArrayList	AttachmentList;
		/// <summary>
		/// Per-attachment values read with Convert.ToBoolean, where true gives an inline
		/// disposition; when it is not empty it must have as many entries as AttachmentList.
		/// </summary>
		private ArrayList	DispList;
		private bool		isloadedfromfile;
		/// <summary>
		/// Held in milliseconds; the TimeOut setter converts from seconds.
		/// </summary>
		private int			tout;
		private bool		isconnected;
		private Socket		socket;
		/// <summary>
		/// Copied from PortNumber by Connect, so every reconnect made inside Send uses the port
		/// that was current at the last Connect.
		/// </summary>
		private int			portnum;
		private int			authtype;
		private string		MailTo;
		private string		MailFrom;
		private string		SUB;
		private string		Data;
		private string		RecptName;
		private string		FromName;
		/// <summary>
		/// Bare addresses of every To, CC and BCC recipient; Send issues one RCPT TO for each
		/// entry.
		/// </summary>
		private StringCollection ToList;
		private StringCollection Namelist;
		private StringCollection Addresslist;
		/// <summary>
		/// Local image paths found in the HTML body, taken from a lowercased copy of it;
		/// ReadEmbdImages reads and embeds each one.
		/// </summary>
		private StringCollection Images;
		private string		MsgFilePath;
		/// <summary>
		/// Directory of the message file, with its trailing separator, set only while
		/// LoadMessageFromFile runs; ReadEmbdImages resolves relative image paths against it.
		/// </summary>
		private string		UrlPath;
		/// <summary>
		/// Holds the HTML after FindImages has escaped it and appended any closing boundary and
		/// image parts; Data and then HTMLData take it from here.
		/// </summary>
		private string		MessageFileBody;
		private string		HTMLData;
		private bool		Complex;
		/// <summary>
		/// Copy of the last complete reply; the AUTH LOGIN steps read the text that follows the
		/// reply code from it.
		/// </summary>
		private string		Md5String;
		/// <summary>
		/// Once this is set, every read and write goes through the TLS stream instead of the raw
		/// socket.
		/// </summary>
		private SslStream	tls;
		private string		ServerResponse;
		/// <summary>
		/// Header values for To, Cc and Bcc, built up by SendMail as quoted names and
		/// angle-bracketed addresses, and emptied after each send.
		/// </summary>
		private string		ToAddressStr;
		private string		BccAddressStr;
		private string		CcAddressStr;

		/// <summary>
		/// Regenerated as fresh GUIDs by every SendMail call; MIME parameters declare bodyBoundary2
		/// and bodyBoundary3 with a leading "--", so their delimiter lines start with four dashes.
		/// </summary>
		private string		headerBoundary = "";
		private string		bodyBoundary1 = "";
		private string		bodyBoundary2 = "";
		private string		bodyBoundary3 = "";

		/// <summary>
		/// Working buffers shared between FormatBase64String and its two worker methods;
		/// FormatBase64String empties them before it returns.
		/// </summary>
		string strFirstHalf = "", strSecondHalf = "";
		string strOutFirstHalf = "", strOutSecondHalf = "";
		#region Class Construction
		public Smtp()
		{
			ccaddress		= "";
			bccaddress		= "";
			// Gives a default port of 25 through this constant's value.
			portnumber		= SMTP_MESSAGE_BODY_NOT_SET;
			replyaddress	= "";
			PriorityValue	= SmtpPriority.Normal;
			MessageTypeValue	= SmtpMessageType.PlainText;
			Authenticationtype	= SmtpAuthenticationType.NoAuthentication;
			charset				= "us-ascii";	
			messagetype			= (int)(SmtpMessageType.PlainText);
			AttachmentList		= new ArrayList();
			DispList			= new ArrayList();
			isloadedfromfile	= false;
			// 120000 milliseconds, which is 120 seconds.
			tout				= 120000;
			isconnected			= false;
			socket				= null;
			MailTo = "";
			RecptName = "";
			MailFrom = "";
			FromName = "";
			SUB = "";
			Data = "";
			Complex = false;
			ToList = new StringCollection();
			Namelist = new StringCollection();
			Addresslist = new StringCollection();
			Images = new StringCollection();
			MsgFilePath = "";
			UrlPath = "";
			MessageFileBody = "";
			username = "";
			password = "";
			HTMLData = "";
			ToAddressStr = "";
			CcAddressStr = "";
			BccAddressStr = "";
		}
		#endregion
		#region Properties
		//This property is used to Get or set CCAddress.
		public string CCAddress
		{
			get{ return ccaddress; }
			set{ ccaddress = value; }
		}

		//This property is used to Get or set BCCAddress.
		public string BCCAddress
		{
			get{ return bccaddress; }
			set{ bccaddress = value; }
		}

		//This property is used to Get or set Timeout value (in seconds).
		public int TimeOut
		{
			get{ return tout; }
			// Takes seconds and stores milliseconds, while the getter returns milliseconds:
			// setting 30 makes the getter return 30000.
			set{	tout = (int)(value *1000);	}
		}


		//This property is used to Get or set TCP Port number for connection, 
		// Default value is 25.
		public int PortNumber
		{
			get{ return portnumber; }
			// Only Connect reads this value, so a change takes effect at the next Connect.
			set{ portnumber = value; }
		}

		//This property is used Get or set replyaddress.
		public string ReplyAddress
		{
			get{ return replyaddress; }
			set{ replyaddress = value; }
		}

		//This property is used to Get or set the character stream type of message.
		public string CharSet
		{
			get{ return charset; }
			set{ charset = value; }
		}

		//This property is used to Get or set the priority.
		public SmtpPriority PriorityValue
		{
			get{ return (SmtpPriority)priority; }
			// Stored as an int; MIMEData writes this number into the X-Priority header.
			set{ priority = Convert.ToInt32(value); }
		}

		//This property is used to Get or set the message type.
		public SmtpMessageType MessageTypeValue
		{
			get{ return (SmtpMessageType)messagetype; }
			set{ messagetype = Convert.ToInt32(value); }
		}

		//This property is used to Get or set the type of authentication.
		public SmtpAuthenticationType Authenticationtype
		{
			get{ return (SmtpAuthenticationType)authtype; }
			// Any value other than NoAuthentication sends ConnectToMailServer down the STARTTLS
			// and AUTH LOGIN path.
			set{ authtype = Convert.ToInt32(value); }
		}

		//This property indicates whether mesage email text is to be loaded from file.
		public bool MessageFromFile
		{
			get{ return isloadedfromfile; }
			// When true, SendMail treats its Message argument as a file path; SendMail resets it
			// to false after each send.
			set{ isloadedfromfile = value; }
		}

		//This property is used to Get or set the username for access to server for account.
		public string UserName
		{
			get{ return username; }
			set{ username = value; }
		}

		//This property is used to Get or set the password for the account.
		public string Password
		{
			get { return password; }
			set { password = value; }
		}

		//This property is used to Get or set the List of attachements.
		public ArrayList AttachmentsList
		{
			get{ return AttachmentList; }
			// SendMail calls Clear on whichever list is held here after each send, so a list
			// passed in by the caller is emptied.
			set { AttachmentList = value; }	
		}

		//This property is used to Get or set the disposition of attachements.
		public ArrayList DispositionList
		{
			get{ return DispList; }
			set { DispList = value; }	
		}
		#endregion
		#region Public Methods.
		private int SocketConnect(string HostAddress, int HostPort)
		{
			// Name resolution sits outside the try, so a lookup failure throws to
			// ConnectToMailServer, which reports SMTP_ERROR_CONNECTION_FAILED.
			IPHostEntry hostentry = Dns.Resolve(HostAddress);
			// Only the first resolved address is used, and the socket is created for IPv4.
			IPEndPoint endpoint = new IPEndPoint((IPAddress)hostentry.AddressList[0], HostPort);
			 
			try
			{
				socket = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
				socket.Connect(endpoint);	
				if (socket.Connected)
				{
					return(SMTP_ERROR_SUCCESS);
				}
				else
				{
					return(SMTP_ERROR_CONNECTION_FAILED);
				}
			}
			catch
			{
				return(SMTP_ERROR_CONNECTION_FAILED);
			}
		}
		/// <summary>
		/// Encodes the whole command at once and writes it to the TLS stream if one exists,
		/// otherwise to the socket; it returns the bytes written, or the count reached so far when
		/// an exception occurs.
		/// </summary>
		private int SocketSend(string Message, int Size, int Secs)
		{
			byte[] mybyte = null;
			int nmsgsnd = 0;
			try
			{
				// Encoding.Default turns each character into bytes, so a non-ASCII character in
				// the text can produce more than one byte.
				mybyte = Encoding.Default.GetBytes(Message);
				if(tls != null)
				{
					tls.Write(mybyte, 0, mybyte.Length);
					nmsgsnd = mybyte.Length;
				}
				else
					nmsgsnd = socket.Send(mybyte, mybyte.Length, SocketFlags.None);
				return(nmsgsnd);	
			}
			catch
			{
				return(nmsgsnd);	
			}
		}
		/// <summary>
		/// Sends a long body in slices of 10240 characters and returns the total bytes written. A
		/// Size of 25000, for example, gives slices of 10240, 10240 and 4520 characters. An
		/// exception stops the loop and returns the total written up to that point.
		/// </summary>
		private long SocketDataSend(string Message, int Size, int Secs)
		{
			byte[] mybyte = null;
			long tmpsndlen = 0;
			int sp = 0;
			int sndinc = (10 * 1024);
			int totread = Size;

			try
			{
				do
				{
					// The last slice shrinks to whatever is left, so Substring never reads past
					// Size.
					if(totread < sndinc)
						sndinc = totread;
					totread -= sndinc;
					mybyte		= Encoding.Default.GetBytes(Message.Substring(sp, sndinc));
					if(tls != null)
					{
						tls.Write(mybyte, 0, mybyte.Length);
						tmpsndlen += mybyte.Length;
					}
					else
						tmpsndlen += socket.Send(mybyte, mybyte.Length, 0);
					sp += sndinc;
				}while(sp < Size);
			}
			catch
			{
				return(tmpsndlen);
			}
			return(tmpsndlen);
		}
		/// <summary>
		/// Performs one read of at most 1024 bytes and decodes it; a reply longer than that, or one
		/// split across packets, needs further calls, which Receive makes. It returns an empty
		/// string on any exception.
		/// </summary>
		private string SocketReceive()
		{
			byte[] bnoutput	= new byte[(1024)];
			int noutput		= 0;
			string strtmp	="";
			try
			{
				bnoutput.Initialize();
				noutput = tls != null ? tls.Read(bnoutput, 0, 1024) : socket.Receive(bnoutput, (1024),0);
				strtmp = Encoding.Default.GetString(bnoutput,0,noutput);
				return(strtmp);
			}
			catch
			{
				return("");
			}
		}
		/// <summary>
		/// Closes the TLS stream first and clears it, so a later reconnect starts on plain TCP; it
		/// then closes the socket and marks the object disconnected. Exceptions are swallowed.
		/// </summary>
		private  void SocketClose()
		{
			try
			{
				if(tls != null)
				{
					tls.Close();
					tls = null;
				}
				socket.Close();
				isconnected = false;
			}
			catch
			{ }
		}
		//This method is used to Connect to specified Mail server, 
		// it returns 0 on success, Non-zero on failure. 
		//**ServerAddress is the IP address of the Mail server you want to connect to.
		public int Connect(string ServerAddress)
		{
			// A null address gives SMTP_ERROR_INVALID_INPUT and a blank one gives
			// SMTP_ERROR_REQUIRED_INPUT_EMPTY; the trimmed value is stored for reconnects and for
			// HELO/EHLO.
			servadd = ServerAddress;
			if(servadd == null)
			{
				return(SMTP_ERROR_INVALID_INPUT);
			}
			servadd = servadd.Trim();
			if(servadd.Length == 0)
			{
				return(SMTP_ERROR_REQUIRED_INPUT_EMPTY);
			}
			portnum = PortNumber;
			int ret = ConnectToMailServer();
			if(ret != SMTP_ERROR_SUCCESS)
			{
				// Every failure from ConnectToMailServer, whether in HELO, TLS or AUTH, reaches
				// the caller as SMTP_ERROR_CONNECTION_FAILED.
				return(SMTP_ERROR_CONNECTION_FAILED);
			}
			return(ret);
		}
		/// <summary>
		/// Reads one complete reply into ServerResponse and Md5String and returns its three-digit
		/// code as a number, such as 250. An empty first read or an exception gives
		/// SMTP_ERROR_NETWORK_ERROR, and a reply whose first three characters are not digits gives
		/// SMTP_ERROR_AUTH_COMMAND_FAILED. Both of these differ from every reply code the callers
		/// expect.
		/// </summary>
		private int Receive()
		{
			Md5String = "";
			ServerResponse = "";
			int iResult = SMTP_ERROR_SUCCESS;
			char[] rcvdcode=new char[3];
			byte[] bnoutput=new byte[512];
			try
			{
				ServerResponse = SocketReceive();
				if(ServerResponse.Trim().Length == 0)
				{
					return(SMTP_ERROR_NETWORK_ERROR);
				}
				// A reply may take several reads: it is whole once it ends with a line break and
				// its last line is not a continuation line such as "250-SIZE".
				string more = ServerResponse;
				// For "250-SIZE\r\n250 OK\r\n", the last newline of the trimmed text is at index
				// 9, so index 13 holds the space after the final 250 and reading stops. A single
				// line such as "220 ready\r\n" gives -1 + 4 = 3, which is also a space. An empty
				// read ends the loop.
				while(more.Length > 0 && (!ServerResponse.EndsWith("\n") || ServerResponse[ServerResponse.TrimEnd('\r', '\n').LastIndexOf('\n') + 4] == '-'))
				{
					more = SocketReceive();
					ServerResponse += more;
				}
				Md5String = ServerResponse;
			}
			catch
			{
				return(SMTP_ERROR_NETWORK_ERROR);
			}
			string srecd=ServerResponse; 
			if(ServerResponse.Trim().Length != 0)
			{
				// Only the first line's code is read; for a multi-line reply, every line carries
				// the same code.
				srecd.CopyTo(0,rcvdcode,0,3);
				string srcode=new string(rcvdcode);
				try
				{
					iResult = Convert.ToInt32(srcode, 10);
				}
				catch
				{
					return(SMTP_ERROR_AUTH_COMMAND_FAILED);
				}
				return(iResult); //response code is returned
			}
			return(SMTP_ERROR_AUTH_COMMAND_FAILED);    		
		}
		/// <summary>
		/// Reads a message file into MessageFileBody, wraps non-HTML text in HTML when messagetype
		/// is 1, and then runs FindImages. It requires a connection and a non-blank path, and
		/// returns SMTP_ERROR_BADFILE_OR_BADPATH when the file cannot be read.
		/// </summary>
		private int LoadMessageFromFile(string filepath)
		{
			int ret=0;
			if(isconnected == false)
			{
				return(SMTP_ERROR_NOT_YET_CONNECTED_TO_SERVER);
			}
			string fpath=filepath.Trim();
			if(fpath == "")
			{
				return(SMTP_ERROR_INVALID_INPUT);
			}
			MsgFilePath=fpath;
			// Takes the directory from the last backslash, or from the last slash when there is no
			// backslash, keeping the separator: "mail\note.htm" gives "mail\".
			int i = MsgFilePath.LastIndexOf("\\");
			if(i == -1)
			{
				i = MsgFilePath.LastIndexOf('/');
			}
			if(i != -1)
			{
				UrlPath = MsgFilePath.Substring(0, i + 1);
			}
			FileStream fs;
			BinaryReader br;
			int nlen;
			byte[] bFileData;
			try
			{
				fs=new FileStream(MsgFilePath,FileMode.Open,FileAccess.Read,FileShare.Read);	
				br=new BinaryReader(fs);
				nlen=(int)fs.Length;
				bFileData = new byte[(int)(nlen)];	
				bFileData=br.ReadBytes(nlen);
				// Appends to, rather than replaces, the previous contents of MessageFileBody,
				// which SendMail empties after each send.
				MessageFileBody += Encoding.Default.GetString(bFileData);
				br.Close();
				fs.Close();
			}
			catch
			{				
				ret=SMTP_ERROR_BADFILE_OR_BADPATH;
				return(ret);
			}
			int ind = fpath.LastIndexOf('.');
			string ExtnName = "";
			if(ind != -1)
			{
				ExtnName = fpath.Substring(ind+1);
			}
			string str;
			// The text is wrapped only when the extension does not contain "htm"; every CRLF
			// becomes "<BR>" plus CRLF so the line breaks survive in HTML.
			if((ExtnName.ToLower()).IndexOf("htm") == -1 && messagetype == 1)
			{
				MessageFileBody = MessageFileBody.Replace("\r\n", "<BR>\r\n");
				str = "<HTML>\r\n<HEAD></HEAD>\r\n<BODY>\r\n";
				str = str + MessageFileBody + "\r\n";
				str += "</BODY>\r\n</HTML>";
				MessageFileBody = str;
			}
			if(messagetype == 1)
			{
				// FindImages rewrites MessageFileBody from this text, escaping "=" and appending
				// the image parts, and it needs UrlPath, which is still set at this point.
				FindImages(MessageFileBody);
			}
			isloadedfromfile = true;
			// Cleared after use, so any later FindImages call resolves relative image paths
			// against an empty directory.
			UrlPath = "";
			return(SMTP_ERROR_SUCCESS);
		}
		//This function takes email information as input, creates a email message and sends it to mail server. 
		//	Returns Zero on success, Non-Zero on failure
		public int SendMail(string RecipientAddress, string FromAddress, string Subject, string Message)
		{
			// Any null argument gives SMTP_ERROR_INVALID_EMAIL_INPUT; after the addresses are
			// checked, at least one of To, CC or BCC and a From address are also required.
			if(isconnected == false)
			{
				return(SMTP_ERROR_NOT_YET_CONNECTED_TO_SERVER);
			}
			if(RecipientAddress == null || FromAddress == null || Subject == null || Message == null)
			{
				return(SMTP_ERROR_INVALID_EMAIL_INPUT);
			}

			// New boundaries for every message make sure they cannot match text left over from an
			// earlier message.
			headerBoundary = Guid.NewGuid().ToString("N");
			bodyBoundary1 = "--" + headerBoundary;			
			bodyBoundary2 = Guid.NewGuid().ToString("N");
			bodyBoundary3 = Guid.NewGuid().ToString("N");
			MailTo = RecipientAddress.Trim();
			// Inline text: HTML is run through FindImages, while plain text is sent as given. From
			// file: Message holds the path that LoadMessageFromFile reads.
			if(isloadedfromfile == false)
			{
				if(Convert.ToInt32(MessageTypeValue) == ((int)SmtpMessageType.Html))
				{
					string strtmp = Message;
					string strWork;
					// The body is taken as a complete document only if it contains "<html>" in any
					// case; otherwise it is wrapped, with CRLF turned into "<BR>" plus CRLF.
					if(strtmp.ToLower().IndexOf("<html>") != -1)
					{
						strWork = strtmp;
					}
					else
					{
						strWork = "<HTML>\r\n<HEAD></HEAD>\r\n<BODY>\r\n";
						strtmp = strtmp.Replace("\r\n", "<BR>\r\n");
						strWork = strWork + strtmp + "\r\n";
						strWork += "</BODY>\r\n</HTML>";
					}
					FindImages(strWork);
					// FindImages leaves the escaped HTML, with its image parts, in
					// MessageFileBody, so Data takes it from there and not from strWork.
					Data = MessageFileBody;
				}
				else
				{
					Data = Message;
				}
			}
			else
			{
				int retval;
				if(Convert.ToInt32(MessageTypeValue) == ((int)SmtpMessageType.Html))
				{
					MessageFileBody = MessageFileBody.Replace("\r\n", "<BR>\r\n");
				}
				retval=LoadMessageFromFile(Message);
				if(retval != SMTP_ERROR_SUCCESS)
				{
					return(retval);
				}
				Data = MessageFileBody;
			}
			servadd = servadd.Trim();
			MailTo = MailTo.Trim();
			MailFrom = MailFrom.Trim();
			SUB = SUB.Trim();
			// A From value of the form Name:address is split at its first colon into a display
			// name and a bare address; without a colon, the display name is empty.
			MailFrom = FromAddress;
			int i;
			i = MailFrom.IndexOf(':');
			if(i != -1)
			{
				FromName = MailFrom.Substring(0, i);
				MailFrom = MailFrom.Substring(i + 1);
			}
			else
			{
				FromName = "";
			}
			SUB = Subject;
			RecptName = RecptName.Trim();
			FromName = FromName.Trim();
			CCAddress = CCAddress.Trim();
			BCCAddress = BCCAddress.Trim();
			// CCAddress and BCCAddress have already been trimmed, so fields that hold only spaces
			// count as empty.
			if(MailTo == "" && CCAddress == "" && BCCAddress == "")
			{
				return(SMTP_ERROR_INVALID_INPUT);
			}
			if(MailFrom == "")
			{
				return(SMTP_ERROR_INVALID_INPUT);
			}
			ToList.Clear();
			Namelist.Clear();
			Addresslist.Clear();

			string tmpaddr;
			string tmpto = MailTo;
			string tmpcc = CCAddress.Trim();
			string tmpbcc = BCCAddress.Trim();

			try
			{
				if(MailTo != "")
				{
					// Semicolons become commas so that either character can separate addresses; a
					// trailing comma is appended so that the last entry is split like the others.
					while(MailTo.IndexOf(';') != -1)
					{
						MailTo = MailTo.Replace(';', ',');
					}
					tmpto = MailTo;
					tmpto += ",";
				}
			}
			catch
			{}
			try
			{
				if(CCAddress != "")
				{
					while(CCAddress.IndexOf(';') != -1)
					{
						CCAddress = CCAddress.Replace(';', ',');
					}
					tmpcc = CCAddress;
					tmpcc += ",";
				}
			}
			catch
			{}

			try
			{
				if(BCCAddress != "")
				{
					while(BCCAddress.IndexOf(';') != -1)
					{
						BCCAddress = BCCAddress.Replace(';', ',');
					}
					tmpbcc = BCCAddress;
					tmpbcc += ",";
				}
			}
			catch
			{}
			int indx;
			int len=tmpto.Length;
			int fromIndex = 0;
			int tmpflg;
			try
			{
				// Each comma-terminated entry is trimmed. An entry "Ann:ann@host" adds "\"Ann\"
				// <ann@host>" to the To header and ann@host to ToList, while a bare address goes
				// to both unchanged. Entries after the first are joined with commas.
				while(len > 0)
				{
					indx = tmpto.IndexOf(',');
					if(indx < 0)
						break;				
					tmpaddr = tmpto.Substring(0, indx);
					tmpaddr = tmpaddr.Trim();
					fromIndex = tmpaddr.IndexOf(':');
					if(fromIndex != -1)
					{
						if(ToAddressStr != "")
						{
							ToAddressStr += ",";
						}
						ToAddressStr += ("\"" + tmpaddr.Substring(0, fromIndex)) + "\" "; 
						ToAddressStr += "<" + tmpaddr.Substring(fromIndex + 1) + ">";
						ToList.Add(tmpaddr.Substring(fromIndex + 1));
					}
					else
					{
						ToList.Add(tmpaddr);
						if(ToAddressStr != "")
						{
							ToAddressStr += ",";
						}
						ToAddressStr += tmpaddr;
					}
					tmpto = tmpto.Substring(indx+1);
					len=tmpto.Length;
				}
				len = tmpcc.Length;
				while(len > 0)
				{
					indx = tmpcc.IndexOf(',');
					if(indx < 0)
						break;				
					tmpaddr = tmpcc.Substring(0, indx);
					tmpaddr = tmpaddr.Trim();
					fromIndex = tmpaddr.IndexOf(':');
					if(fromIndex != -1)
					{
						if(CcAddressStr != "")
						{
							CcAddressStr += ",";
						}
						CcAddressStr += ("\"" + tmpaddr.Substring(0, fromIndex)) + "\" "; 
						CcAddressStr += ("<" + tmpaddr.Substring(fromIndex + 1) + ">");
						ToList.Add(tmpaddr.Substring(fromIndex+ 1));
					}
					else
					{
						ToList.Add(tmpaddr);
						if(CcAddressStr != "")
						{
							CcAddressStr += ",";
						}
						CcAddressStr += tmpaddr;
					}
					tmpcc = tmpcc.Substring(indx + 1);
					len=tmpcc.Length;
				}
				// BCC entries get RCPT commands through ToList, but MIMEData writes only the To
				// and Cc headers, so BccAddressStr never reaches the message.
				len = tmpbcc.Length;
				while(len > 0)
				{
					indx=tmpbcc.IndexOf(',');
					if(indx < 0)
						break;				
					tmpaddr = tmpbcc.Substring(0, indx);
					tmpaddr = tmpaddr.Trim();
					fromIndex = tmpaddr.IndexOf(':');
					if(fromIndex != -1)
					{
						if(BccAddressStr != "")
						{
							BccAddressStr += ",";
						}
						BccAddressStr += ("\"" + tmpaddr.Substring(0, fromIndex)) + "\" ";
						BccAddressStr += "<" + tmpaddr.Substring(fromIndex + 1 ) + ">";
						ToList.Add(tmpaddr.Substring(fromIndex + 1));
					}
					else
					{
						ToList.Add(tmpaddr);
						if(BccAddressStr != "")
						{
							BccAddressStr += ",";
						}
						BccAddressStr += tmpaddr;
					}
					tmpbcc = tmpbcc.Substring(indx + 1);
					len = tmpbcc.Length;
				}
				// With more than one envelope recipient, any single recipient name is cleared.
				if(ToList.Count > 1)
				{
					RecptName = "";
				}
				// The per-message state below is reset only when Send returns normally, whatever
				// its result, so the attachments, CC and BCC must be set again before each
				// SendMail.
				tmpflg = Send();
				HTMLData = "";
				AttachmentList.Clear();
				DispositionList.Clear();
				Message = "";
				isloadedfromfile = false;
				Images.Clear();
				ToList.Clear();
				CCAddress = "";
				BCCAddress = "";
				MsgFilePath = "";
				MessageFileBody = "";
				ToAddressStr = "";
				BccAddressStr = "";
				CcAddressStr = "";
				return(tmpflg);
			}
			catch
			{
				return(SMTP_ERROR_NETWORK_ERROR);
			}
		}
		#endregion
		/// <summary>
		/// Runs one mail transaction on the open connection: MAIL FROM, RCPT TO for each ToList
		/// entry, then MIMEData, which sends DATA and the body, and finally a check for 250. On
		/// most failures it closes the socket and reconnects, so the caller stays connected for the
		/// next message.
		/// </summary>
		private int Send()
		{
			int tmpflg;
			int tolen;
			// For HTML, the prepared markup moves to HTMLData, which MIMEData places in the
			// text/html part, and Data is emptied.
			if(Convert.ToInt32(MessageTypeValue) == ((int)(SmtpMessageType.Html)))
			{
				HTMLData = Data;
				Data = "";
			}
			tmpflg = Mail(MailFrom);
			// The socket is closed and reopened, not reset with RSET, so the failed transaction
			// cannot carry over into the next message.
			if(tmpflg > SMTP_ERROR_SUCCESS)
			{
				SocketClose();
				ConnectToMailServer();
				return(SMTP_ERROR_NETWORK_ERROR);
			}
			if(Receive() != WEBMAIL_HELO_MAIL_OR_RCPT_COMMAND_SUCCESS)
			{
				SocketClose();
				ConnectToMailServer();
				return(SMTP_ERROR_MAIL_COMMAND_FAILED);
			}
			int indexvar;
			StringCollection FailedAddresses = new StringCollection();
			tolen = ToList.Count;
			for(indexvar = 0; indexvar < tolen; indexvar++)
			{
				string ToAddress;
				int tsize = ToList.Count;
				if(tsize < 1)
				{
					return(SMTP_ERROR_INVALID_INPUT);
				}
				int i = 0;
				ToAddress = "";
				ToAddress = ToList[indexvar];
				tmpflg = Rcpt(ToAddress);
				if(tmpflg != SMTP_ERROR_SUCCESS)
				{
					return(tmpflg);
				}
				// The first rejected recipient ends the whole send; the addresses after it are
				// never offered to the server.
				if(Receive() != WEBMAIL_HELO_MAIL_OR_RCPT_COMMAND_SUCCESS)
				{
					FailedAddresses.Add(ToAddress);
					SocketClose();
					ConnectToMailServer();
					return(SMTP_ERROR_RCPT_COMMAND_FAILED);
				}
				i = i + 1;
			}
			tmpflg = MIMEData();
			if(tmpflg != SMTP_ERROR_SUCCESS)
			{
				SocketClose();
				ConnectToMailServer();
				// A result of 1 from MIMEData is reported as SMTP_ERROR_DATA_COMMAND_FAILED, and
				// any other code passes through unchanged.
				return(tmpflg == 1 ? SMTP_ERROR_DATA_COMMAND_FAILED : tmpflg);
			}
			// This 250 answers the "\r\n.\r\n" terminator and means the server has accepted the
			// message.
			if(Receive() != WEBMAIL_HELO_MAIL_OR_RCPT_COMMAND_SUCCESS)
			{
				SocketClose();
				ConnectToMailServer();
				return(SMTP_ERROR_DATA_COMMAND_FAILED);
			}			
			return(SMTP_ERROR_SUCCESS);
		}
		/// <summary>
		/// Replaces count characters at index with strPath: StrReplace(4, "cid:x", 3, "abc abc")
		/// gives "abc cid:x". An out-of-range index, such as -1 from a failed search, makes it
		/// return an empty string.
		/// </summary>
		private string StrReplace(int index, string strPath, int count, string FileData)
		{
			try
			{
				string strSub1, strSub2;
				strSub1 = FileData.Substring(0, index);
				strSub2 = FileData.Substring(index + count);
				FileData = strSub1 + strPath + strSub2;
				return(FileData);
			}
			catch
			{
				return("");
			}
		}
		/// <summary>
		/// Scans the HTML for a body background and for img src values, rewrites each local path to
		/// "cid:" plus its file name, and collects the paths in Images. It then stores the
		/// "="-escaped HTML in MessageFileBody, appends any closing boundary, and appends the image
		/// parts through ReadEmbdImages. Searches run on a lowercased copy, while replacements go
		/// into FileData.
		/// </summary>
		private int FindImages(string FileData)
		{
			Images.Clear();
			string strTmp, strUpData, strImageTag;
			int nimage, bimage, eimage, indxpth;
			int indx = 0;
			string strFilepath, strTmp1;
			string strFilename = "";
			string strLowData = "";
			strUpData = FileData;
			strUpData = strUpData.ToLower();
			// Only the first body tag is checked for a background attribute, whose value may be in
			// double quotes, in single quotes or unquoted.
			bimage = strUpData.IndexOf("<body", indx);
			if(bimage != -1)
			{
				eimage = strUpData.IndexOf(">", bimage);
				if(eimage != -1)
				{
					strImageTag = strUpData.Substring(bimage, (eimage-bimage));
					indx = strImageTag.IndexOf("background", indx);
					if(indx != -1)
					{
						int spos   = strImageTag.IndexOf("=", (indx + "background".Length));
						if(spos != -1)
						{
							bimage = strImageTag.IndexOf("\"", (spos + 1));
							if(bimage != -1)
							{
								eimage = strImageTag.IndexOf("\"", (bimage + 1));
								strTmp = strImageTag.Substring((bimage+1), (eimage-bimage-1));
							}
							else
							{
								bimage = strImageTag.IndexOf("'", (spos + 1));
								if(bimage != -1)
								{
									eimage = strImageTag.IndexOf("'", (bimage + 1));
									strTmp = strImageTag.Substring((bimage+1), (eimage-bimage-1));
								}
								else
								{
									eimage = strImageTag.IndexOf(" ", (spos + 3));
									if(eimage != -1)
									{
										strTmp = strImageTag.Substring((spos+1), (eimage-spos-1));
									}
									else
									{
										strTmp = strImageTag.Substring((spos+1));
									}
								}
							}
							indxpth = strTmp.LastIndexOf('\\');
							if( indxpth == -1)
							{
								indxpth = strTmp.LastIndexOf('/');
								if( indxpth == -1)
								{
									strFilepath = strTmp;
								}
								else
								{
									strFilepath = strTmp.Substring(indxpth + 1);
								}
							}
							else
							{
								strFilepath = strTmp.Substring(indxpth + 1);
							}
							strTmp = strTmp.TrimStart(null);
							strTmp = strTmp.TrimEnd(null);
							// A background path is added to Images only once, and never when it is
							// empty.
							nimage = Images.IndexOf(strTmp);
							if(nimage == -1 && strTmp != "")
							{
								Images.Add(strTmp);
							}
							strTmp1 = "cid:" + strFilepath;
							string strReplace = "=3D\"" + strTmp + "\"";
							nimage = strUpData.IndexOf(strTmp);
							// The position is found in the lowercased copy, which has the same
							// offsets as FileData because lowercasing keeps the length here.
							FileData = StrReplace(nimage, strTmp1, (strTmp.Length), FileData);
						}
					}
				}
				// The index is reset so that the img search starts at the top of the document.
				bimage = 0;
				eimage = 0;
				indx = 0;
				strImageTag= "";
			}
			while(true)
			{
				string strSrc = "";
				bimage = strUpData.IndexOf("<img", indx);
				// The next search starts just past this "<img", so each tag is visited once even
				// when it is skipped.
				indx = bimage + 4;
				if(bimage == -1)
				{
					break;
				}
				bimage = strUpData.IndexOf("src", (bimage + "<IMG".Length));
				bimage = strUpData.IndexOf("=", (bimage + 3));
				// The src value runs from the "=" to the tag's closing ">", and its quotes or a
				// trailing space are stripped below: src="pics\logo.gif" yields pics\logo.gif.
				int spos = strUpData.IndexOf(">", (bimage + "src".Length));
				if(spos != -1)
				{
					strSrc = strUpData.Substring((bimage + 1), (spos-bimage-1));
				}
				if(strSrc != "")
				{
					strSrc = strSrc.TrimStart(null);
					strSrc = strSrc.TrimEnd(null);
					if((int)strSrc.IndexOf('"', 0) == 0)
					{
						eimage = strSrc.IndexOf("\"", 1);
						if(eimage != -1)
						{
							strSrc = strSrc.Substring(1, (eimage - 1));
						}
					}
					else if((int)strSrc.IndexOf('\'', 0) == 0)
					{
						eimage = strSrc.IndexOf("'", 1);
						if(eimage != -1)
						{
							strSrc = strSrc.Substring(1, (eimage - 1));
						}
					}
					else
					{
						eimage = strSrc.IndexOf(" ", 0);
						if(eimage != -1)
						{
							strSrc = strSrc.Substring(0, (eimage));
						}
					}
					eimage = (int)((int)eimage + spos);
					strFilepath = strSrc;
					strFilepath = strFilepath.TrimStart(null);
					strFilepath = strFilepath.TrimEnd(null);
					// Absolute http and https sources are left in place and not embedded.
					if(String.Compare(strFilepath, 0, "http://", 0, 7, true) != 0)
					{
						if(String.Compare(strFilepath, 0, "https://", 0, 8, true) != 0)
						{
							indxpth = strFilepath.LastIndexOf('\\');
							if(indxpth == -1)
							{
								indxpth = strFilepath.LastIndexOf('/');
							}
							if(indxpth == -1)
							{
								strFilename = strFilepath;
							}
							else
							{
								strFilename = (string)(strFilepath.Substring(indxpth + 1));
							}
							strFilename = strFilename.TrimStart(null);
							strFilename = strFilename.TrimEnd(null);
							string strDummy;
							// A source that already starts with "cid:" is left as it is and the
							// scan moves on.
							if(String.Compare(strFilename, 0, "cid:", 0, 4, true) != 0)
							{
								strDummy = (string)("cid:" + strFilename);
							}
							else
							{
								strDummy = strFilename;
								indx = eimage + strDummy.Length;
								continue;
							}
							string						strReplace = "=3D\"";
									strReplace += strDummy;
									strReplace += "\"";
									strLowData = FileData.ToLower();
							// FileData is lowercased again because earlier replacements have moved
							// text away from the offsets in strUpData.
							nimage = strLowData.IndexOf(strFilepath);
							FileData = StrReplace(nimage, strDummy, (strFilepath.Length), FileData);
							strFilepath = strFilepath.TrimStart(null);
							strFilepath = strFilepath.TrimEnd(null);
							// Each path is collected once; a second img tag with the same source
							// is rewritten but does not add a second part.
							nimage = Images.IndexOf(strFilepath);
							if(nimage == -1)
							{
								if(strFilepath != "")
									Images.Add(strFilepath);
							}
						}
					}
				}
			}
			// The HTML goes out quoted-printable, so its "=" is escaped before the embedded images,
			// which are base64, are added.
			MessageFileBody = FileData.Replace("=", "=3D");
			MessageFileBody += "\r\n" + "\r\n";
			// Closes the multipart/alternative part that holds the HTML: bodyBoundary3 when it is
			// nested inside related, which is inside mixed; bodyBoundary2 when it sits directly
			// under related. With neither attachments nor images, no closing line is needed here.
			if(AttachmentList.Count > 0)
			{
				if(Images.Count > 0)
				{
					MessageFileBody += "----" + bodyBoundary3 + "--";
				}
				else
				{
					MessageFileBody += "----" + bodyBoundary2 + "--";
				}
			}
			else
			{
				if(Images.Count > 0)
				{
					MessageFileBody += "----" + bodyBoundary2 + "--";
				}
			}
			MessageFileBody += "\r\n" + "\r\n";
			if(Images.Count > 0)
			{
				ReadEmbdImages();
			}
			return(SMTP_ERROR_SUCCESS);
		}
		/// <summary>
		/// Turns each path in Images into a base64 image part whose Content-ID is the file name,
		/// matching the "cid:" references written by FindImages, and appends the parts to
		/// MessageFileBody. Files that cannot be opened are skipped without an error.
		/// </summary>
		private int ReadEmbdImages()
		{
			int i	= 0;
			string strImages = "";
			while(i < Images.Count)
			{
				string		FileName, strThird;
				string		strSecond;
				string		FileWithPath;
				int indx = 0;
				if((Images[i].IndexOf("file:///", 0, Math.Min(8, Images[i].Length)) != -1) || (Images[i].IndexOf("FILE:///", 0, Math.Min(8, Images[i].Length)) != -1))
				{
					strThird = Images[i].Substring(8);
					Images.RemoveAt(i);
					Images.Insert(i, strThird);
				}
				else if((Images[i].IndexOf("file://", 0, Math.Min(7, Images[i].Length)) != -1) || (Images[i].IndexOf("FILE://", 0, Math.Min(7, Images[i].Length)) != -1))
				{
					strSecond = Images[i].Substring(7);
					Images.RemoveAt(i);
					Images.Insert(i, strSecond);
				}
				indx = Images[i].LastIndexOf('\\');
				if(indx == -1)
				{
					FileName = Images[i];
				}
				else
				{
					FileName = Images[i].Substring(indx + 1);
				}
				// Slashes become backslashes; if the first path segment has no colon, as a drive
				// letter would, the path is taken as relative to UrlPath.
				Images[i] = Images[i].Replace('/', '\\');
				indx = Images[i].IndexOf('\\', 0);
				if(indx == -1)
				{
					FileWithPath = UrlPath + "\\" + Images[i];
				}
				else
				{
					string Drive = Images[i].Substring(0, indx);
					indx = Drive.IndexOf(":");
					if(indx == -1)
					{
						FileWithPath = UrlPath + "\\" + Images[i];
					}
					else
					{
						FileWithPath = Images[i];
					}
				}
				FileStream dr;
				try
				{
					dr=File.Open(FileWithPath, FileMode.Open, FileAccess.Read);
				}
				catch
				{
					i = i + 1;
					continue;
				}
				byte[] attach =new byte[(int)(dr.Length)];
				dr.Read(attach,0,attach.Length); 
				dr.Close();
				string extn = "";
				indx = FileName.LastIndexOf('.');
				if(indx != -1)
				{
					extn = FileName.Substring(indx+1);
				}		
				strImages += "\r\n" + "\r\n" + "--";
				// With attachments, the images sit in the related part delimited by bodyBoundary2;
				// without attachments, the related part is the top level delimited by
				// headerBoundary.
				if(AttachmentList.Count > 0)
				{
					strImages += "--" + bodyBoundary2 + "\r\n";
				}
				else
				{
					strImages += headerBoundary + "\r\n";
				}
				strImages += "Content-Type: image/";
				// Here indx comes from the dot search in the file name, so a name without a dot is
				// labeled image/bmp, and any other name uses its extension as the subtype.
				if(indx == -1)
				{
					strImages += "bmp";
				}
				else
				{
					strImages += extn;
				}
				strImages += ";name=";
				strImages += "\"";
				strImages += FileName;
				strImages +="\"" + "\r\n";
				strImages += "Content-Transfer-Encoding: base64" + "\r\n";
				strImages += "Content-ID: ";
				strImages += "<";
				strImages += FileName; 
				strImages += ">\r\n\r\n";
				try
				{
					String codedBuff = Convert.ToBase64String(attach, 0, attach.Length);
					codedBuff  = FormatBase64String(codedBuff);
					strImages += codedBuff;
				}
				catch{}
				strImages += "\r\n" + "\r\n";
				i = i + 1;
			}
			MessageFileBody += strImages;
			return(SMTP_ERROR_SUCCESS);
		}
		/// <summary>
		/// Sends DATA and expects 354, then builds the whole message: the headers, the top-level
		/// content type, nested multipart parts for HTML and images, an empty or plain text part,
		/// the HTML part, and each attachment. It dot-stuffs the result, streams it, and sends the
		/// terminator. It returns 0 after sending, or an error code without sending the body.
		/// </summary>
		private int MIMEData()
		{
			string body="";
			StringBuilder mytmpbody=new StringBuilder();
			string message;
			string message3;
			string mimedata="";
			string date;
			DateTime dtt;
			StringCollection extension;
			StringCollection filename;

			int k;
			int tmpflg;
			FileStream fs;
			BinaryReader br;
			int nlen;
			byte[] bFileData;

			/*Stream Starts*/
			try
			{
				if(SocketSend("DATA\r\n", 6, tout) == -1)
				{
					return(SMTP_ERROR_NETWORK_ERROR);
				}
			}
			catch
			{
				return(SMTP_ERROR_DATA_COMMAND_FAILED);
			}
			if(Receive() != WEBMAIL_DATA_COMMAND_SUCCESS)
			{
				return(SMTP_ERROR_DATA_COMMAND_FAILED);
			}
			DateTime dateToday = DateTime.Today;
			date = dateToday.ToLongDateString();
			dtt = DateTime.Now;
			// The date and time are written with the current culture's long formats.
			mytmpbody = mytmpbody.Append("Date: "+ date + " " + dtt.ToLongTimeString() + "\r\n");
			// Both branches write the same text, so the header always reads From: "name"<address>,
			// with empty quotes when there is no display name.
			if(FromName == "")
				mytmpbody = mytmpbody.Append("From: \"" + StripLineBreaks(FromName));
			if(FromName != "")
				mytmpbody = mytmpbody.Append("From: \"" + StripLineBreaks(FromName));
			if(MailFrom == "")
				mytmpbody = mytmpbody.Append("\"<" + StripLineBreaks(MailFrom) + ">\r\n");
			if(MailFrom != "")
				mytmpbody = mytmpbody.Append("\"<" + StripLineBreaks(MailFrom) + ">\r\n");
			if(ToAddressStr != "")
				mytmpbody = mytmpbody.Append("To: " + StripLineBreaks(ToAddressStr) + "\r\n");
			if(CcAddressStr != "")
				mytmpbody = mytmpbody.Append("Cc: " + StripLineBreaks(CcAddressStr) + "\r\n");
			if(SUB != "")
				mytmpbody = mytmpbody.Append("Subject: " + StripLineBreaks(SUB) + "\r\n");
			mytmpbody = mytmpbody.Append("Organization: RaltaNex Technologies");
			mytmpbody = mytmpbody.Append("\r\n");
			mytmpbody = mytmpbody.Append("MIME-Version: 1.0\r\n");
			// Attachments make the top level multipart/mixed; without them, HTML is
			// multipart/related when images are embedded and multipart/alternative otherwise, and
			// plain text is a single 7bit text/plain body.
			if(AttachmentList.Count > 0)
			{
				mytmpbody = mytmpbody.Append("Content-Type: multipart/mixed; boundary=\"" + headerBoundary + "\"\r\n");
				Complex = true;
			}
			else
			{
				if(Convert.ToInt32(MessageTypeValue) == (int)SmtpMessageType.Html)
				{
					if(Images.Count > 0)
					{
						mytmpbody = mytmpbody.Append("Content-Type: multipart/related;type=");
						mytmpbody = mytmpbody.Append("\"");
						mytmpbody = mytmpbody.Append("multipart/alternative");
						mytmpbody = mytmpbody.Append("\";");
						mytmpbody = mytmpbody.Append("boundary=\"" + headerBoundary + "\"\r\n");
					}
					else
					{
						mytmpbody = mytmpbody.Append("Content-Type: multipart/alternative; boundary=\"" + headerBoundary + "\"\r\n");
					}
				}
				else
				{
					mytmpbody = mytmpbody.Append("Content-Type: text/plain;");
					mytmpbody = mytmpbody.Append("\r\n");
					mytmpbody = mytmpbody.Append("\t");
					mytmpbody = mytmpbody.Append("charset=");
					mytmpbody = mytmpbody.Append("\"");
					mytmpbody = mytmpbody.Append(CharSet);
					mytmpbody = mytmpbody.Append("\"\r\n");
					mytmpbody = mytmpbody.Append("Content-Transfer-Encoding: 7bit\r\n");
				}
			}
			if(ReplyAddress != "")
				mytmpbody = mytmpbody.Append("Reply-To: " + StripLineBreaks(ReplyAddress) +	"\r\n");
			string prstr = "";
			switch(Convert.ToInt32(PriorityValue))
			{
				case (int)SmtpPriority.Low: prstr = "Low"; break;		
				case (int)SmtpPriority.Normal: prstr = "Normal"; break;		
				case (int)SmtpPriority.High: prstr = "High"; break;		
				default: prstr= "Normal"; break;
			}
			// The numeric priority and its Low/Normal/High label are written unless the priority
			// equals -1; values outside the three named ones are labeled Normal.
			if(Convert.ToInt32(PriorityValue) != (int)SOCKET_ERROR)
			{
				mytmpbody = mytmpbody.Append("X-Priority:");
				mytmpbody = mytmpbody.Append(Convert.ToInt32(PriorityValue));
				mytmpbody = mytmpbody.Append("\r\n");
				mytmpbody = mytmpbody.Append("X-VELRELIXMail-Priority: " + prstr + "\r\n");	
			}
			mytmpbody = mytmpbody.Append("X-Mailer: RaltaNex Mailer\r\n");
			mytmpbody = mytmpbody.Append("\r\n");
			// Every multipart message, meaning HTML or anything with attachments, gets the
			// preamble and opens its first top-level part here.
			if(Convert.ToInt32(MessageTypeValue) != (int)SmtpMessageType.PlainText || AttachmentList.Count > 0)
			{
				mytmpbody = mytmpbody.Append("This is a multi-part message in MIME format.\r\n\r\n");
				mytmpbody = mytmpbody.Append("--" + headerBoundary + "\r\n");
			}
			// With attachments and HTML, the first mixed part nests related, then alternative,
			// when there are images, or only alternative when there are none; the "--" inside each
			// quoted boundary gives its delimiter four dashes.
			if(AttachmentList.Count > 0)
			{
				if(Convert.ToInt32(MessageTypeValue) == (int)SmtpMessageType.Html)
				{
					if(Images.Count > 0 && Complex)
					{
						mytmpbody = mytmpbody.Append("Content-Type: multipart/related;\r\n\ttype=\"multipart/alternative\";\r\n\t");
						mytmpbody = mytmpbody.Append("boundary=\"--" + bodyBoundary2 + "\"\r\n\r\n\r\n");
						mytmpbody = mytmpbody.Append("----" + bodyBoundary2 + "\r\n");
						mytmpbody = mytmpbody.Append("Content-Type: multipart/alternative;\r\n       boundary=\"--" + bodyBoundary3 + "\"\r\n\r\n\r\n");
						mytmpbody = mytmpbody.Append("----" + bodyBoundary3 + "\r\n");
					}
					else
					{
						mytmpbody = mytmpbody.Append("Content-Type: multipart/alternative;\r\n       boundary=\"--" + bodyBoundary2 + "\"\r\n\r\n\r\n");
						mytmpbody = mytmpbody.Append("----" + bodyBoundary2 + "\r\n");
					}
				}
			}
			else if(Convert.ToInt32(MessageTypeValue) == (int)SmtpMessageType.Html && Images.Count > 0)
			{
				// Without attachments but with images, the related top level holds a nested
				// alternative part delimited by bodyBoundary2.
				mytmpbody = mytmpbody.Append("Content-Type: multipart/alternative;\r\n\t");
				mytmpbody = mytmpbody.Append("boundary=\"--" + bodyBoundary2 + "\"\r\n\r\n\r\n");
				mytmpbody = mytmpbody.Append("----" + bodyBoundary2 + "\r\n");
				Complex = true;
			}
			// The text/plain part opens here for multipart messages; a plain single-part message
			// already carries its content type in the top-level headers.
			if(Convert.ToInt32(MessageTypeValue) != (int)SmtpMessageType.PlainText || AttachmentList.Count > 0)
			{
				mytmpbody = mytmpbody.Append("Content-Type: text/plain;");
				mytmpbody = mytmpbody.Append("\r\n");
				mytmpbody = mytmpbody.Append("\t");
				mytmpbody = mytmpbody.Append("charset=");
				mytmpbody = mytmpbody.Append("\"");
				mytmpbody = mytmpbody.Append(CharSet);
				mytmpbody = mytmpbody.Append("\"\r\n");
				mytmpbody = mytmpbody.Append("Content-Transfer-Encoding: 7bit");
				mytmpbody = mytmpbody.Append("\r\n\r\n");
			}
			// For HTML, the text/plain alternative stays empty, while for plain text it carries
			// Data.
			if(Convert.ToInt32(MessageTypeValue) == (int)SmtpMessageType.Html)
			{
				mytmpbody = mytmpbody.Append("\r\n\r\n");
			}
			else
			{
				if(Data != "")
				{
					mytmpbody = mytmpbody.Append(Data + "\r\n\r\n");
				}
				else
				{
					mytmpbody = mytmpbody.Append("\r\n\r\n");
				}
			}
			// The separator before the HTML part uses the innermost boundary chosen above,
			// bodyBoundary3, bodyBoundary2 or headerBoundary, so that the HTML lands in the same
			// alternative part as the plain text.
			if(Convert.ToInt32(MessageTypeValue) == (int)SmtpMessageType.Html)
			{
				if(AttachmentList.Count > 0)
				{
					if(Images.Count > 0)
					{
						mytmpbody = mytmpbody.Append("----" + bodyBoundary3 + "\r\n");
					}
					else
					{
						mytmpbody = mytmpbody.Append("----" + bodyBoundary2 + "\r\n");
					}
				}
				else
				{
					if(Images.Count > 0)
					{
						mytmpbody = mytmpbody.Append("----" + bodyBoundary2 + "\r\n");
					}
					else
					{
						mytmpbody = mytmpbody.Append("--" + headerBoundary + "\r\n");
					}	
				}
				mytmpbody = mytmpbody.Append("Content-Type: text/html;");
				mytmpbody = mytmpbody.Append("\r\n");
				mytmpbody = mytmpbody.Append("\t");
				mytmpbody = mytmpbody.Append("charset=");
				mytmpbody = mytmpbody.Append("\"");
				mytmpbody = mytmpbody.Append(CharSet);
				mytmpbody = mytmpbody.Append("\"");
				mytmpbody = mytmpbody.Append("\r\n");
				mytmpbody = mytmpbody.Append("Content-Transfer-Encoding: quoted-printable\r\n");
				mytmpbody = mytmpbody.Append("\r\n");
				// HTMLData already contains the closing alternative boundary and any image parts
				// appended by FindImages.
				mytmpbody = mytmpbody.Append(HTMLData);
				mytmpbody = mytmpbody.Append("\r\n");
			}
			// Closes the related part so the attachments that follow are siblings in the top-level
			// mixed part.
			if(Convert.ToInt32(MessageTypeValue) == (int)SmtpMessageType.Html && Images.Count > 0 && AttachmentList.Count > 0)
			{
				message3 = "\r\n----" + bodyBoundary2 + "--\r\n";
				mytmpbody = mytmpbody.Append(message3);
			}
			extension = new StringCollection();
			filename = new StringCollection();
			// The extension is the text after the last dot, and the file name is the text after
			// the last backslash: C:\out\report.xls gives "xls" and "report.xls".
			for(k = 0; k < AttachmentList.Count; k++)
			{
				string frm ;
				frm = AttachmentList[k].ToString().Substring((Convert.ToString(AttachmentList[k]).LastIndexOf('.') + 1)).Trim();
				extension.Add(frm);
				string tosstr ;
				tosstr = Convert.ToString(AttachmentList[k]);
				tosstr = tosstr.Substring(tosstr.LastIndexOf('\\') + 1);
				filename.Add(tosstr);
			}
			for(k = 0; k < AttachmentList.Count; k++)
			{
				if(Convert.ToInt32(MessageTypeValue) != (int)SmtpMessageType.PlainText)
					mytmpbody = mytmpbody.Append("\r\n");
				mytmpbody = mytmpbody.Append("--" + headerBoundary + "\r\n");
				// Extensions are compared exactly and case-sensitively, so "DOC" or "jpg" falls
				// through to application/octet-stream.
				if(extension[k] == "doc")
				{
					mytmpbody = mytmpbody.Append("Content-Type: application/octet-stream; ");
				}
				else if(extension[k] == "gif")
				{
					mytmpbody = mytmpbody.Append("Content-Type: image/gif; ");
				}
					else if(extension[k] == "txt" || extension[k] == "csv")
				{
					mytmpbody = mytmpbody.Append("Content-Type: text/plain;");
				}
					else if(extension[k] == "htm" || extension[k] == "html")
				{
					mytmpbody = mytmpbody.Append("Content-Type: text/html;");
				}
					else if(extension[k] == "jpeg")
				{
					mytmpbody = mytmpbody.Append("Content-Type: image/jpeg; ");
				}
					else if(extension[k] == "xls")
				{
					mytmpbody = mytmpbody.Append("Content-Type: application/octet-stream; ");
				}
					else if(extension[k] == "avi")
				{
					mytmpbody = mytmpbody.Append("Content-Type: video/avi; ");
				}
					else if(extension[k] == "bmp")
				{
					mytmpbody = mytmpbody.Append("Content-Type: image/bmp; ");
				}
					else if(extension[k] == "exe")
				{
					mytmpbody = mytmpbody.Append("Content-Type: application/x-msdownload; ");
				}
					else
				{
					mytmpbody = mytmpbody.Append("Content-Type: application/octet-stream; ");
				}
				mytmpbody = mytmpbody.Append("name=\"" + filename[k] +"\"\r\n");
				// txt, htm, html and csv files are inserted as raw text marked 7bit; every other
				// type is base64-encoded by PrepareBody.
				if(extension[k] == "txt" || extension[k] == "htm" || extension[k] == "html" || extension[k] == "csv")
				{
					mytmpbody = mytmpbody.Append("Content-Transfer-Encoding: 7bit\r\n");
				}
				else
				{
					mytmpbody = mytmpbody.Append("Content-Transfer-Encoding: base64\r\n");
				}
				// A mismatched DispositionList aborts the send after DATA has been accepted, so
				// Send then closes the connection and reconnects.
				if(AttachmentList.Count > 0 && DispositionList.Count > 0)
				{
					if(AttachmentList.Count != DispositionList.Count)
					{
						return(SMTP_DISPOSITION_LIST_NOT_SET_CORRECTLY);
					}
				}
				if(DispositionList.Count == 0)
				{
					mytmpbody = mytmpbody.Append("Content-Disposition: attachment; ");
				}
				else
				{
					// An entry that Convert.ToBoolean reads as true marks the attachment inline,
					// and false marks it as an attachment.
					if(!(Convert.ToBoolean(DispositionList[k])))
					{
						mytmpbody = mytmpbody.Append("Content-Disposition: attachment; ");
					}
					else
					{
						mytmpbody = mytmpbody.Append("Content-Disposition: inline; ");
					}
				}

				mytmpbody = mytmpbody.Append("filename=\"" + filename[k] + "\""+ "\r\n" +  "\r\n");
				mimedata = "";
				tmpflg = 0;
				if(extension[k] == "txt" || extension[k] == "htm" || extension[k] == "html" || extension[k] == "csv")
				{
					try
					{
						fs=new FileStream(AttachmentList[k].ToString(),FileMode.Open,FileAccess.Read,FileShare.Read);	
						br=new BinaryReader(fs);
						nlen=(int)fs.Length;
						bFileData = new byte[(int)(nlen)];	
						bFileData=br.ReadBytes(nlen);
						mimedata += Encoding.Default.GetString(bFileData);
						mimedata += "\r\n";
						br.Close();
						fs.Close();
					}
					catch
					{				
						return(SMTP_ERROR_BADFILE_OR_BADPATH);
					}
				}
				else
					tmpflg = PrepareBody(Convert.ToString(AttachmentList[k]), ref mimedata);
				// A file that cannot be read aborts the message with
				// SMTP_ERROR_BADFILE_OR_BADPATH, and Send then closes and reconnects.
				if(tmpflg != SMTP_ERROR_SUCCESS)
				{
					return(tmpflg);
				}
				mytmpbody = mytmpbody.Append(mimedata);
			}
			// Closes the outermost boundary of any multipart message.
			if(Convert.ToInt32(MessageTypeValue) != (int)SmtpMessageType.PlainText || AttachmentList.Count > 0)
			{
				mytmpbody = mytmpbody.Append("\r\n--" + headerBoundary + "--\r\n");
			}
			body = mytmpbody.ToString();
			// Dot-stuffing must run on the finished body, before the terminator is added, so that
			// no body line can end the DATA section early.
			string sent = FinalBody(body);
			try
			{
				SocketDataSend(sent, sent.Length, tout);	
			}
			catch
			{
				return(SMTP_ERROR_NETWORK_ERROR);
			}
			// The terminator is sent separately so that FinalBody never doubles its dot.
			message = "\r\n.\r\n";
			try
			{
				SocketSend(message, message.Length, tout);	
			}
			catch
			{
				return(SMTP_ERROR_NETWORK_ERROR);
			}
			/*Stream Ends*/
			return(SMTP_ERROR_SUCCESS);
		}
		/// <summary>
		/// Reads the whole file, encodes it as base64, wraps it into 76-character lines and returns
		/// it in Body followed by CRLF. A file that cannot be opened gives
		/// SMTP_ERROR_BADFILE_OR_BADPATH, and an encoding or read failure gives
		/// SMTP_ERROR_NETWORK_ERROR.
		/// </summary>
		private int PrepareBody(String Path, ref string Body)
		{
			string tpath = "";
			string str = "";
			string pfile = Path;
			FileStream fs;
			try
			{
				fs=File.Open(pfile, FileMode.Open,FileAccess.Read);
			}
			catch
			{
				return(SMTP_ERROR_BADFILE_OR_BADPATH);
			}
			byte[] attach =new byte[(int)(fs.Length)];
			try
			{
				fs.Read(attach,0,attach.Length); 
				tpath=Convert.ToBase64String(attach,0,attach.Length);
				tpath = FormatBase64String(tpath);
			}
			catch
			{
				return(SMTP_ERROR_NETWORK_ERROR);
			}
			str = tpath;
			str = str + "\r\n";
			fs.Close() ;
			Body = str;
			return(SMTP_ERROR_SUCCESS);
		}
		/// <summary>
		/// Inserts CRLF after every 76 characters of base64. Input longer than 1000 characters is
		/// split at a multiple of 76 and the two halves are wrapped on two threads; because the
		/// halves pass through instance fields, two calls must not overlap on one instance.
		/// </summary>
		private string FormatBase64String(string strInput)
		{
			string strOutput = "";
			int iInputLen = strInput.Length;
			if(iInputLen > 1000)
			{
				// For 2000 characters: 2000 / 76 = 26 lines, and half of that is 13, so the split
				// falls at 13 * 76 = 988. The first half ends exactly on a line, which keeps the
				// line breaks evenly spaced after the halves are joined.
				int iCount = iInputLen / 76;
				strFirstHalf = strInput.Substring(0, ((iCount / 2) * 76));
				strSecondHalf = strInput.Substring((iCount / 2) * 76);
				Thread t1 = new Thread(new ThreadStart((ThreadOne)));
				Thread t2 = new Thread(new ThreadStart((ThreadTwo)));
				t1.Start();
				t2.Start();
				t1.Join();
				t2.Join();
				strOutput = strOutFirstHalf + strOutSecondHalf;
			}
			else
			{
				strFirstHalf = strInput;
				ThreadOne();
				strOutput = strOutFirstHalf;
			}
			// The buffers are emptied so that large strings are not kept between calls.
			strFirstHalf = strSecondHalf = strOutFirstHalf = strOutSecondHalf = "";
			return(strOutput);
		}
		/// <summary>
		/// Inserts CRLF at 76, 154, 232 and so on, a step of 78 that includes each inserted pair,
		/// once for every full 76 characters. An input that is an exact multiple of 76 therefore
		/// ends with CRLF.
		/// </summary>
		private void ThreadOne()
		{
			StringBuilder strFirst = new StringBuilder(strFirstHalf);
			int iInputLen = strFirst.Length;
			if(iInputLen >= 76)
			{
				int iCount = iInputLen / 76;
				int Start = 76;
				for(int i = 0; i < iCount; i ++)
				{
					strFirst = strFirst.Insert(Start, "\r\n");
					Start += 78;
				}
			}
			strOutFirstHalf = strFirst.ToString();
		}
		/// <summary>
		/// Applies the same wrapping as ThreadOne to the second half, writing the result to
		/// strOutSecondHalf.
		/// </summary>
		private void ThreadTwo()
		{
			StringBuilder strSecond = new StringBuilder(strSecondHalf);
			int iInputLen = strSecond.Length;
			if(iInputLen >= 76)
			{
				int iCount = iInputLen / 76;
				int Start = 76;
				for(int i = 0; i < iCount; i ++)
				{
					strSecond = strSecond.Insert(Start, "\r\n");
					Start += 78;
				}
			}
			strOutSecondHalf = strSecond.ToString();
		}
		/// <summary>
		/// Doubles a dot at the start of the body and after every CRLF, so that "a\r\n.b" becomes
		/// "a\r\n..b" and no line can be read as the end of data.
		/// </summary>
		private string FinalBody(string sTemp)
		{
			string sStart = "\r\n.";
			string sEnd = "\r\n..";

			if(sTemp.StartsWith("."))			
			{
				sTemp = "." + sTemp;

			}
			sTemp = sTemp.Replace(sStart, sEnd);
			return(sTemp);
		}
		/// <summary>
		/// Removes every CR and LF so that a value placed in a header or command cannot start a new
		/// line; null is returned unchanged.
		/// </summary>
		private static string StripLineBreaks(string value)
		{
			if(value == null)
			{
				return(value);
			}
			return(value.Replace("\r", "").Replace("\n", ""));
		}
		/// <summary>
		/// Sends MAIL FROM with the bare address in angle brackets; the reply is read by Send.
		/// </summary>
		private int Mail(string MailFrom)
		{
			char[] bsent=new char[280];	
			string sent="MAIL FROM:<"+ StripLineBreaks(MailFrom) + ">\r\n";
			bsent=sent.ToCharArray();
			string send=new string(bsent);
			try
			{
				if(SocketSend(send, send.Length, tout) == -1)
				{
					return(SMTP_ERROR_NETWORK_ERROR);		
				}
			}
			catch
			{
				return(SMTP_ERROR_NETWORK_ERROR);		
			}
			return(SMTP_ERROR_SUCCESS);		
		}
		/// <summary>
		/// Sends RCPT TO for a single address; Send reads the reply and checks for 250.
		/// </summary>
		private int Rcpt(string MailTo)
		{
			char[] bsent=new char[256];	
			string sent="RCPT TO:<"+ StripLineBreaks(MailTo) + ">\r\n";
			bsent=sent.ToCharArray();
			string send=new string(bsent);
			try
			{
				if(SocketSend(send, send.Length, tout) == -1)
				{
					return(SMTP_ERROR_NETWORK_ERROR);		
				}
			}
			catch
			{
				return(SMTP_ERROR_NETWORK_ERROR);		
			}
			return(SMTP_ERROR_SUCCESS);			
		}
		/// <summary>
		/// Opens the socket, checks the 220 greeting and greets the server, authenticating when
		/// required, then sets isconnected. Each failure closes the socket and returns an error
		/// code. Send also calls it to reconnect after a failed transaction.
		/// </summary>
		private int ConnectToMailServer()
		{
			int retval = SMTP_ERROR_SUCCESS;
			try
			{
				retval = SocketConnect(servadd, portnum);
			}
			catch
			{
				return(SMTP_ERROR_CONNECTION_FAILED);
			}

			if(retval == SMTP_ERROR_SOCKET_CREATION_FAILED)
			{
				SocketClose();
				return(SMTP_ERROR_CONNECTION_FAILED);
			}
			if(Receive() != WEBMAIL_CONNECTION_OK)
			{
				SocketClose();
				return(SMTP_ERROR_CONNECTION_FAILED);
			}
			string sent;
			// Without authentication, HELO is sent with the server address as its argument, and
			// the greeting must be answered with 250.
			if(Convert.ToInt32(Authenticationtype) == (int)(SmtpAuthenticationType.NoAuthentication))
			{
				sent=("HELO "+ servadd + "\r\n");
				if(SocketSend(sent, sent.Length, tout) == -1)
				{
					SocketClose();
					return(SMTP_ERROR_NETWORK_ERROR);
				}
				if(Receive() != WEBMAIL_HELO_MAIL_OR_RCPT_COMMAND_SUCCESS)
				{
					SocketClose();
					return(SMTP_ERROR_HELO_COMMAND_FAILED);
				}
			}
			else
			{
				// With authentication, EHLO is sent first so that the server lists its extensions,
				// which the STARTTLS check below reads from ServerResponse.
				sent=("EHLO "+ servadd + "\r\n");
				if(SocketSend(sent, sent.Length, tout) == -1)
				{
					SocketClose();
					return(SMTP_ERROR_NETWORK_ERROR);
				}
				if(Receive() != WEBMAIL_HELO_MAIL_OR_RCPT_COMMAND_SUCCESS)
				{
					SocketClose();
					return(SMTP_ERROR_HELO_COMMAND_FAILED);
				}
				// The user name and password go only over TLS: the server must offer STARTTLS,
				// and after the handshake the session starts again with EHLO.
				sent = "STARTTLS\r\n";
				// STARTTLS is sent only if the EHLO reply mentions it, and the server must answer
				// with 220 before the handshake can start.
				if(ServerResponse.ToUpper().IndexOf("STARTTLS") == -1 || SocketSend(sent, sent.Length, tout) == -1 || Receive() != WEBMAIL_CONNECTION_OK)
				{
					SocketClose();
					return(SMTP_ERROR_AUTH_COMMAND_FAILED);
				}
				try
				{
					// From here on, tls is set, so every send and receive goes through the
					// encrypted stream; the handshake validates the server under the name that was
					// passed to Connect.
					tls = new SslStream(new NetworkStream(socket));
					tls.AuthenticateAsClient(servadd);
				}
				catch
				{
					SocketClose();
					return(SMTP_ERROR_CONNECTION_FAILED);
				}
				// After the handshake, the session restarts and EHLO must be sent again.
				sent=("EHLO "+ servadd + "\r\n");
				if(SocketSend(sent, sent.Length, tout) == -1 || Receive() != WEBMAIL_HELO_MAIL_OR_RCPT_COMMAND_SUCCESS)
				{
					SocketClose();
					return(SMTP_ERROR_HELO_COMMAND_FAILED);
				}
				// AUTH LOGIN is a three-step exchange: the server sends a 334 prompt, the client
				// answers with the base64 user name, the server sends another 334, the client
				// answers with the base64 password, and a final 235 means success.
				string atype = "LOGIN";
				sent=("AUTH " + atype + "\r\n");
				if(SocketSend(sent, sent.Length, tout) == -1)
				{
					SocketClose();
					return(SMTP_ERROR_NETWORK_ERROR);
				}
				if(Receive() != 334)
				{
					SocketClose();
					return(SMTP_ERROR_AUTH_COMMAND_FAILED);
				}
				// Takes the prompt text after the reply code and its space, up to the first CRLF.
				string Digest = Md5String.Substring(4);
				int idx = Digest.IndexOf("\r\n");
				Digest = Digest.Substring(0, idx);
				// The user name and password are encoded from their ASCII bytes, so characters
				// outside ASCII do not keep their values.
				string hexString = System.Convert.ToBase64String(Encoding.ASCII.GetBytes(UserName));
				hexString += "\r\n";
				if(SocketSend(hexString, hexString.Length, tout) == -1)
				{
					SocketClose();
					return(SMTP_ERROR_NETWORK_ERROR);
				}
				if(Receive() != 334)
				{
					SocketClose();
					return(SMTP_ERROR_AUTH_COMMAND_FAILED);
				}
				string Digest1 = Md5String.Substring(4);
				int idx1 = Digest1.IndexOf("\r\n");
				Digest = Digest1.Substring(0, idx1);
				
				string passwd = System.Convert.ToBase64String(Encoding.ASCII.GetBytes(Password));
				passwd += "\r\n";
				if(SocketSend(passwd, passwd.Length, tout) == -1)
				{
					SocketClose();
					return(SMTP_ERROR_NETWORK_ERROR);
				}
				if(Receive() != 235)
				{
					SocketClose();
					return(SMTP_ERROR_AUTH_COMMAND_FAILED);
				}
			}
			// isconnected is set only after every step has succeeded, and SendMail and Disconnect
			// require it.
			isconnected=true;
			return(SMTP_ERROR_SUCCESS);
		}
		//This method is used to Disconnect from the mail server.
		public int Disconnect()
		{
			// Sends QUIT and returns success only for a 221 reply; the socket is closed on every
			// path once a connection has existed.
			if(isconnected == false)
			{
				return((int)SMTP_ERROR_NOT_YET_CONNECTED_TO_SERVER);
			}

			try
			{
				if(SocketSend("QUIT\r\n", 6, tout) == -1)
				{
					try
					{
						SocketClose(); 
					}
					catch
					{
						return(SMTP_ERROR_QUIT_COMMAND_FAILED);
					}
					return(SMTP_ERROR_NETWORK_ERROR);
				}
				if(Receive() == (int)(221))
				{
					try
					{
						SocketClose(); 
					}
					catch
					{
						return(SMTP_ERROR_QUIT_COMMAND_FAILED);
					}
					return(SMTP_ERROR_SUCCESS);
				}
				try
				{
					SocketClose(); 
				}
				catch
				{
					return(SMTP_ERROR_QUIT_COMMAND_FAILED);
				}
				return(SMTP_ERROR_QUIT_COMMAND_FAILED);
			}
			catch
			{
				SocketClose();
				return(SMTP_ERROR_QUIT_COMMAND_FAILED);
			}
		}
	}
}
