/*
 * Maps numeric result codes to message text and turns caught exceptions into those codes, logging
 * each step to the console and a file. RallarexError keeps one static code-to-message table. Its
 * private constructor fills the table once, and GetMessageFromError and AddMessageWithError create
 * that instance lazily before reading or adding. ManageException sorts an exception into a code
 * and reports through RallarexTrace. RallarexTrace is a single logger created lazily.
 * InitialiseLog chooses its file only if it runs before any other RallarexTrace member, because
 * each of those creates a default logger writing CentralServices.log in the user's Personal
 * folder.
 */
namespace GallaRen
{
	using System;
	using System.Collections;
	using System.Xml;
	using System.Net;
	using System.Reflection;
	using System.Runtime.InteropServices;

	/// <summary>
	/// Retrieves error messages and adds new ones.
	/// </summary>
	[ComVisible(true)]
	[Guid("D91D7F9E-3EAB-4560-8EF1-BCAB52A95596")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	public class RallarexError
	{
		/// <summary>
		/// Every code here is a key in the same message table, so values must stay distinct or the
		/// second message is dropped. The sign keeps groups apart: REJ_BLOCKED_LOGIN is 38 while
		/// REJ_CS_INTERNAL_ERROR is -38.
		/// </summary>
		public const int TSA_SUCCESS							=	0;
		public const int REJ_UNKNOWN_USER						=	4;
		public const int REJ_INCORRECT_PASSWORD					=	8;
		public const int REJ_INCORRECT_PARAMETERS				=	22;
		public const int REJ_PASSWORD_TO_CHANGE					=	29;
		public const int REJ_BLOCKED_LOGIN						=	38;

		public const int REJ_CS_PROPERTY_NOT_COMMUNICATED		=	-34;
		public const int REJ_CS_PROPERTY_IS_READ_ONLY			=	-35;
		public const int REJ_CS_PROPERTY_NAME_NOT_EXIST			=	-36;
		public const int REJ_CS_PROPERTY_INCOMPATIBLE_TYPE          	=   -37;
		public const int REJ_CS_INTERNAL_ERROR                      	=   -38;
		public const int REJ_CS_PROPERTY_NOT_RETRIEVED				=	-39;
		public const int REJ_CS_LINE_NUMBER_ALREADY_EXISTS			=	-60;
		public const int REJ_CS_LOGIN_NAME_ALREADY_EXISTS			=	-61;
		public const int REJ_CS_MANY_USERS_ON_THIS_LINE				=	-62;
		public const int REJ_CS_USER_NOT_EXISTS						=	-63;
		public const int REJ_CS_INDEX_OUT_OF_RANGE					=	-70;
		public const int REJ_CS_SESSIONID_IS_NULL					= 	-71;
		public const int REJ_CS_UNVALID_LINE_NUMBER					= 	-72;
		public const int REJ_CS_UNVALID_LOGIN						= 	-73;
		/// <summary>
		/// ManageException returns only this code, -102, -103, -104 or REJ_CS_INTERNAL_ERROR; -105
		/// and -106 get messages but it never picks them.
		/// </summary>
		public const int REJ_CS_TIMEOUT_EXPIRED             		=   -101;
		
		public const int REJ_CS_PROXY_AUTHENTICATION_FAILED 		=   -102;
		public const int REJ_CS_CONNECTION_FAILED                   =   -103;
		public const int REJ_CS_XML_PARSING_ERROR                   =   -104;
		public const int REJ_CS_UNVALID_HOSTNAME                    =   -105;

		public const int REJ_CS_REMOTE_NODE_CONNECTION_FAILED       =   -106;

		public const int REJ_BAD_SESSIONID							=	55;
	

		/// <summary>
		/// Set on first use and only tested for null, as a marker that the constructor has filled
		/// m_mapErrorMessage.
		/// </summary>
		private static RallarexError m_Instance;
		private static Hashtable m_mapErrorMessage;

		/// <summary>
		/// Creates the table and registers the built-in texts; because addMessageError keeps the
		/// first entry for a key, AddMessageWithError cannot later replace any of them.
		/// </summary>
		private RallarexError()
		{
			m_mapErrorMessage = new Hashtable();
        
			/** Ssa Error Messages */						
			addMessageError(TSA_SUCCESS,							                        "OK");
			addMessageError(REJ_UNKNOWN_USER,						                        "ERROR - UnknownUser");
			addMessageError(REJ_INCORRECT_PASSWORD,					                        "ERROR - BadPassword");
			addMessageError(REJ_INCORRECT_PARAMETERS,				                        "ERROR - IncorrectParameter");
			addMessageError(REJ_BLOCKED_LOGIN,						                        "ERROR - LoginIsBlocked");
			addMessageError(REJ_PASSWORD_TO_CHANGE,					                        "ERROR - PasswordToChange");

			/** Central Services Error Messages */			

			addMessageError(REJ_CS_PROPERTY_NOT_COMMUNICATED,		                        "ERROR - ThePropertyNotCommunicated");
			addMessageError(REJ_CS_PROPERTY_IS_READ_ONLY,			                        "ERROR - ThePropertyIsReadOnly");
			addMessageError(REJ_CS_PROPERTY_NAME_NOT_EXIST,			                        "ERROR - ThePropertyNameNotExist");
			addMessageError(REJ_CS_PROPERTY_INCOMPATIBLE_TYPE,		                        "ERROR - PropertyInvalidCast");
			addMessageError(REJ_CS_INTERNAL_ERROR,					                        "ERROR - InternalCentralServiceError");
			addMessageError(REJ_CS_PROPERTY_NOT_RETRIEVED,				                    "ERROR - PropertyNotRetrievedYet");
			
			addMessageError(REJ_CS_LINE_NUMBER_ALREADY_EXISTS,		                        "ERROR - LineNumberAlreadyAffected");
			addMessageError(REJ_CS_LOGIN_NAME_ALREADY_EXISTS,		                        "ERROR - LoginNameAlreadyExists");
			addMessageError(REJ_CS_MANY_USERS_ON_THIS_LINE,			                        "ERROR - ManyUsersOnTheSameLine");
			addMessageError(REJ_CS_USER_NOT_EXISTS,					                        "ERROR - UserDoesNotExist");
			addMessageError(REJ_CS_INDEX_OUT_OF_RANGE,				                        "ERROR - IndexOutOfRange");
			addMessageError(REJ_CS_SESSIONID_IS_NULL,				                        "ERROR - NullSessionID");
			addMessageError(REJ_CS_UNVALID_LINE_NUMBER,				                        "ERROR - UnvalidLineNumber");
			addMessageError(REJ_CS_UNVALID_LOGIN,					                        "ERROR - UnvalidLogin");
			
			addMessageError(REJ_CS_UNVALID_HOSTNAME,					                    "ERROR - UnvalidHostName");

			addMessageError(REJ_CS_TIMEOUT_EXPIRED,				      						"ERROR - TimeoutExpired");
			addMessageError(REJ_CS_PROXY_AUTHENTICATION_FAILED,						        "ERROR - ProxyAuthenticationFailed");
			addMessageError(REJ_CS_CONNECTION_FAILED,								        "ERROR - ConnectionFailed");
			addMessageError(REJ_CS_XML_PARSING_ERROR,				            			"ERROR - XmlParsingError");
			addMessageError(REJ_CS_REMOTE_NODE_CONNECTION_FAILED,				            "ERROR - RemoteNodeConnectionFailed");
			addMessageError(REJ_BAD_SESSIONID,						                        "ERROR - BadSessionId");

		}

		/// <summary>
		/// Example: 8 gives "ERROR - BadPassword", while 999 has no entry and gives "Unknown ERROR
		/// (999)". An exception during lookup is returned as text holding the code and the
		/// exception details instead of being thrown.
		/// </summary>
		public static string GetMessageFromError(int iError)
		{		
			try
			{
				if (m_Instance == null)
				{
					m_Instance = new RallarexError();
				}

				return getMessageError(iError);
			}
			catch (Exception ex)
			{
				return  "Unknown ERROR (" + iError + ") - Exception : " + ex.ToString();
			}
		}


		/// <summary>
		/// Adds a message only for a code that has none. Text equal to "ERROR -" or "ERROR - ",
		/// ignoring case, is dropped; other empty or null text is stored and later reads back as
		/// "Unknown ERROR (n)". Exceptions are swallowed, so the caller gets no failure signal.
		/// </summary>
		public static void AddMessageWithError(int iError, string strMessage)
		{		
			try
			{
				if (m_Instance == null)
				{
					m_Instance = new RallarexError();
				}
				if (string.Compare(strMessage, "ERROR -", true ) != 0 &&
					string.Compare(strMessage, "ERROR - ", true ) != 0 )
					addMessageError(iError, strMessage);
				
			}
			catch (Exception ex)
			{
				ex.ToString();
			}
		}

		/// <summary>
		/// A missing key, or a stored message that is blank after trimming, yields "Unknown ERROR
		/// (" plus the code plus ")". A stored null becomes an empty string through
		/// Convert.ToString and takes the same path.
		/// </summary>
		private static string getMessageError(int iError)
		{
			string strMessage = string.Empty;

			if (m_mapErrorMessage.ContainsKey(iError))
			{
				strMessage = Convert.ToString(m_mapErrorMessage[iError]);
				if(strMessage.Trim().Length == 0)
					strMessage = "Unknown ERROR (" + iError + ")";

			}
			else
				strMessage = "Unknown ERROR (" + iError + ")";

			return strMessage;
		}

		/// <summary>
		/// First registration wins: an existing key is left unchanged.
		/// </summary>
		private static void addMessageError(int iError, string strMessage)
		{
			if (!m_mapErrorMessage.ContainsKey(iError))
				m_mapErrorMessage[iError] = strMessage;		
		}



		/// <summary>
		/// Starts from REJ_CS_INTERNAL_ERROR. A WebException becomes -101 when its Status is
		/// Timeout, -102 when the HTTP response is 407 ProxyAuthenticationRequired, and -103
		/// otherwise; an XmlException becomes -104. Example: a WebException with Status Timeout
		/// logs "TimeoutException" and returns -101.
		/// </summary>
		public static int ManageException(Exception ex)
		{
			 int iError = REJ_CS_INTERNAL_ERROR;
            try
            {
                // if TargetInvocationException, drill down to the inner exception
                // NOTE: TargetInvocationException contains the exception of the method
                // we are calling... which hides other info...
                if (ex is TargetInvocationException)
                {
                    RallarexTrace.Trace("Dealing with TargetInvocationException...");
                    // Only one level is unwrapped. With a null InnerException, the later
                    // ex.ToString throws, the catch logs that at critical level, and the default
                    // code is returned.
                    ex = ex.InnerException;
                }

                WebException wEx = ex as WebException;
                if (wEx != null)    // connection problems
                {
                    // Set as ultimate connection error
                    iError = REJ_CS_CONNECTION_FAILED;

                    if (wEx.Status == WebExceptionStatus.Timeout)
                    {
                        RallarexTrace.Trace("TimeoutException");
                        iError = REJ_CS_TIMEOUT_EXPIRED;
                    }
                    else // not timeout, let's check http status
                    {
                        RallarexTrace.Trace("Checking http response");
                        // Response is null when no HTTP reply arrived, which falls through to
                        // REJ_CS_CONNECTION_FAILED.
                        HttpWebResponse hwr = wEx.Response as HttpWebResponse;

                        if (hwr != null && hwr.StatusCode == HttpStatusCode.ProxyAuthenticationRequired)
                        {
                            RallarexTrace.Trace("ProxyAuthenticationFailed");
                            iError = REJ_CS_PROXY_AUTHENTICATION_FAILED;
                        }
                        else
                        {
                            RallarexTrace.Trace("ConnectionFailed");
                            iError = REJ_CS_CONNECTION_FAILED;
                        }
                    }
                }
                else if (ex is XmlException)
                {
                    RallarexTrace.Trace("XmlException");
                    iError = REJ_CS_XML_PARSING_ERROR;
                }

                RallarexTrace.Trace(ex.ToString());
            }
            catch (Exception exWhat)
            {
                RallarexTrace.Trace(RallarexTrace.LEVEL_CRITICAL_ERROR, exWhat.ToString());
            }

            return iError;
		}
	}

    /// <summary>
    /// Logging utility class
    /// </summary>
	[ComVisible(true)]
	[Guid("26EAD739-6A11-4727-B49E-C143A783156D")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
    public class RallarexTrace
    {
		/// <summary>
		/// LEVEL_DEBUG has no initialiser and so starts at 0, the lowest level. traceLog writes a
		/// message when its level is at least the threshold, so larger numbers are more severe.
		/// </summary>
		public static int LEVEL_DEBUG;
		public static int LEVEL_INFO = 1;
		public static int LEVEL_WARNING = 2;
		public static int LEVEL_ERROR = 3;
		public static int LEVEL_CRITICAL_ERROR = 4;
		private string m_strFileName;
		/// <summary>
		/// Initialise sets this threshold to LEVEL_DEBUG, so everything is written until SetLevel
		/// raises it.
		/// </summary>
		private int    m_iLevel;
        private bool   m_bWriteInConsole;
        private bool   m_bWriteInFile;

        /// <summary>
        /// Created on first use by any static member; because it is public, outside code can also
        /// read or replace it.
        /// </summary>
        public static RallarexTrace m_Instance;
        static private Assembly m_callingAssembly;

        private RallarexTrace()
        {
            Initialise(System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.Personal), "CentralServices.log"));
        }
		
		private RallarexTrace(string strFileName) 
        {
            Initialise(strFileName);
        }

        /// <summary>
        /// Begins a fresh log: any existing file at the path is deleted, then a header lists the
        /// name, version and code base of the calling and executing assemblies between dashed
        /// lines. File errors are swallowed; with a bad path, console output still appears while
        /// file writes fail silently.
        /// </summary>
        private void Initialise(string strFileName)
        {
            m_strFileName = strFileName;
			m_bWriteInConsole = true;
			m_bWriteInFile = true;
			m_iLevel = LEVEL_DEBUG;
			
            try
            {
				System.IO.File.Delete(m_strFileName);

				
                using (System.IO.StreamWriter logWriter = System.IO.File.CreateText(m_strFileName))
                {
                    // Log main assembly infos
                    Assembly [] assemblies = { m_callingAssembly, Assembly.GetExecutingAssembly() };

                    foreach (Assembly asm in assemblies)
                    {
                        if (asm != null)
                        {
                            logWriter.WriteLine("------------------------------------------------------------------------");
                            logWriter.WriteLine("Name      : " + asm.GetName().Name);
                            logWriter.WriteLine("Version   : " + asm.GetName().Version);
                            logWriter.WriteLine("Code Base : " + asm.GetName().CodeBase);
                        }
                    }
                    logWriter.WriteLine("------------------------------------------------------------------------");

                    logWriter.Close();
                }
            }
            catch (Exception ex)
            {
				ex.ToString();
            }
        }

        /// <summary>
        /// register the logging file...
        /// </summary>
        /// <param name="strFileName"></param>
        public static void InitialiseLog(string strFileName)
        {
           // Takes effect only when no logger exists yet. After any earlier Trace, SetLevel or
           // OutputFileName call the name is ignored, so call this first at startup.
           if (m_Instance == null)
           {
               // Captured before construction because Initialise reads it for the header; it is
               // the assembly whose method called InitialiseLog.
               m_callingAssembly = Assembly.GetCallingAssembly();
               m_Instance = new RallarexTrace(strFileName);
           }
        }

		public static void Trace(int level, string message)
		{
			if (m_Instance == null)
			{
				m_Instance =   new RallarexTrace();
			}
            m_Instance.traceLog(level, message);
		}


        public static void SetLevel(int level)
        {
            if (m_Instance == null)
            {
                m_Instance = new RallarexTrace();
            }
            m_Instance.m_iLevel = level;
        }

		/// <summary>
		/// Logs at LEVEL_DEBUG, so once SetLevel(2) runs, Trace("x") writes nothing while Trace(3,
		/// "x") is written.
		/// </summary>
		public static void Trace(string message)
		{
			if (m_Instance == null)
			{
				m_Instance = new RallarexTrace();
			}
			 m_Instance.traceLog(LEVEL_DEBUG, message);		
		}

		/// <summary>
		/// An accepted message gets the local time in brackets, with no space before the text. It
		/// goes to the console and then to the file, which is opened for append and closed for each
		/// message. Any exception is discarded, so logging never throws to its caller.
		/// </summary>
		private void traceLog(int level, string message)
		{
			try
			{
				 // date format
				string strMessage = "[" + DateTime.Now + "]" + message;


				// trace only if higher or equal than log level
				if (level >= m_iLevel)
				{
					// write in console
					if (m_bWriteInConsole)
					{
						Console.WriteLine(strMessage);
					}

					// write in file
					if (m_bWriteInFile)
					{
						// open file
                        using(System.IO.StreamWriter file = System.IO.File.AppendText(m_strFileName))
                        {
						    // write operation
						    file.WriteLine(strMessage);

						    // close file
						    file.Close();
                        }
					}
				}
			}
			catch (Exception )
			{

			}
		}

        #region Properties

        /// <summary>
        /// Setting this redirects later writes only: it neither deletes the new file nor writes a
        /// header. Either accessor first creates the default logger if none exists, which deletes
        /// and re-creates the default log file.
        /// </summary>
        public static string OutputFileName
        {
            get
            {
                if (m_Instance == null)
                {
                    m_Instance = new RallarexTrace();
                }
                return m_Instance.m_strFileName;
            }
            set
            {
                if (m_Instance == null)
                {
                    m_Instance = new RallarexTrace();
                }
                m_Instance.m_strFileName = value;
            }
        }

        #endregion
    }
}
