/*
 * Drives a PBX configuration web service for COM clients, with CaocCentralServices as the one
 * stateful client and CSUserData and CSUser as its name table and user record. A caller sets the
 * address with SetConnectionParameters2 and may probe the API version with GetCapabilities. It
 * then logs in or hands over a session and login. GetUsers, GetGlobalProperties and
 * GetUserProperties cache PBX data that ReadUserAt and the Read*Property methods then serve
 * locally. User writes change only the cached profile until CommitUserProperties sends it. The
 * service wrapper is built lazily from the current address, port, scheme and version, and is
 * dropped whenever one of them changes.
 */
namespace GallaRen
{
	using System;
	using System.Collections;
	using System.Net;
	using System.Net.Sockets;
	using System.Reflection;
	using System.Runtime.InteropServices;
	using GallaRen.OxoServiceWrapper;

	/// <summary>
	/// Names of the user properties: the fields of the user profile.
	/// </summary>
	[ComVisible(true)]
	public class CSUserData
	{
		/// <summary>
		/// These are the profile's own field names, which the user property methods use unchanged,
		/// so each can be passed straight to ReadUserProperty* and WriteUserProperty*.
		/// </summary>
		public const string USER_NAME = OXOuserProfile.NAME;
		public const string USER_FIRST_NAME = OXOuserProfile.FIRST_NAME;
		public const string USER_MAIN_NUMBER = OXOuserProfile.MAIN_NUMBER;
		public const string PIMPHONY_TYPE = OXOuserProfile.PIMPHONY_TYPE;
		public const string PIMPHONY_PROFIL = OXOuserProfile.PIMPHONY_PROFIL;
		public const string PIMPHONY_TOPOLOGY = OXOuserProfile.PIMPHONY_TOPOLOGY;
		public const string PIMPHONY_MAC_ADDRESS = OXOuserProfile.PIMPHONY_MAC_ADDRESS;
		public const string ONLINE_UPDATE_ENABLED = OXOuserProfile.ONLINEUPDATE_ENABLED;
		public const string ONLINE_UPDATE_BY_USER = OXOuserProfile.ONLINEUPDATE_BY_USER;
		public const string ONLINE_UPDATE_CHECK = OXOuserProfile.ONLINEUPDATE_CHECK;
		public const string ONLINE_UPDATE_AUTO = OXOuserProfile.ONLINEUPDATE_AUTO;
		public const string ONLINE_UPDATE_TOBEUPDATED = OXOuserProfile.ONLINEUPDATE_TO_BE_UPDATED;
		public const string USER_SET_TYPE = OXOuserProfile.SET_TYPE;
		public const string USER_EMAIL_ADDRESS = OXOuserProfile.EMAIL_ADDRESS;
		public const string USER_EMAIL_NOTIF_ADDRESS = OXOuserProfile.EMAIL_NOTIFICATION_ADDRESS;
		public const string USER_VMAIL_NOTIF_OPT = OXOuserProfile.VMAIL_NOTIFICATION_OPTIONS;
		public const string USER_STATE = OXOuserProfile.USER_STATE;
		public const string PIMPHONY_INSTALLED_VERSION = OXOuserProfile.PIMPHONY_INSTALLED_VERSION;
		public const string PIMPHONY_CURRENT_VERSION = OXOuserProfile.PIMPHONY_CURRENT_VERSION;
		public const string PIMPHONY_STATE = OXOuserProfile.PIMPHONY_STATE;
		public const string USER_RIGHTS = OXOuserProfile.RIGHTS;
	}

	/// <summary>
	/// One entry of the PBX's user list.
	/// </summary>
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	public class CSUser
	{
		/// <summary>
		/// ReadUserAt fills these, writing an empty string where the PBX has no value.
		/// </summary>
		public string FirstName = string.Empty;
		public string LastName = string.Empty;
		public string EDN = string.Empty;
	}

	/// <summary>
	/// The Central Services client: every member returns 0 or a RallarexError code.
	/// </summary>
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	public class CaocCentralServices
	{
		/// <summary>
		/// The only capability flag; GetCapabilities sets it when the PBX offers API version 2.
		/// </summary>
		public const long CS_CAPS_GLOBAL = 1;

		/// <summary>
		/// Availability bits reported by the property readers: global properties give 1 (read),
		/// user properties give 3 (read and write).
		/// </summary>
		private const int PROPERTY_READ = 1;
		private const int PROPERTY_WRITE = 2;

		/// <summary>
		/// Maps the names callers use for global properties to OXOGlobalProperties field names; a
		/// name missing from this table is reported as not existing.
		/// </summary>
		private static readonly Hashtable m_globalNames = new Hashtable();
		/// <summary>
		/// Bit order of the voicemail options number: notify is 1, url 2, attachment 4, autodelete
		/// 8.
		/// </summary>
		private static readonly string[] m_voiceMailFlags = { "notify", "url", "attachment", "autodelete" };

		/// <summary>
		/// Starts at version 2 and changes only in GetCapabilities.
		/// </summary>
		private OxoServiceVersion m_version = OxoServiceVersion.VERSION_2;
		private XmlOxoService m_service;
		private string m_address;
		private int m_port;
		private bool m_https;
		/// <summary>
		/// In milliseconds. The connection test waits this long, and the service wrapper gets the
		/// same value as its Timeout.
		/// </summary>
		private int m_timeout = 20000;
		/// <summary>
		/// Set by LoginUser or SetSessionId. Members that need a session return
		/// REJ_CS_SESSIONID_IS_NULL while it is null, and GetGlobalProperties uses it to pick the
		/// session call over the application call.
		/// </summary>
		private string m_sessionId;
		private string m_login;
		private string m_app;
		private ShortOXOUser[] m_users;
		private OXOGlobalProperties m_globalProperties;
		private OXOuserProfile m_userProfile;

		static CaocCentralServices()
		{
			m_globalNames["OXO_release"] = OXOGlobalProperties.OXO_RELEASE;
			m_globalNames["OXO_cpuid"] = OXOGlobalProperties.OXO_CPUID;
			m_globalNames["OnlineUpdate_url"] = OXOGlobalProperties.ONLINEUPDATE_URL;
			m_globalNames["OnlineUpdate_enabled"] = OXOGlobalProperties.DEFAULT_ONLINEUPDATE_ENABLED;
			m_globalNames["OnlineUpdate_check"] = OXOGlobalProperties.DEFAULT_ONLINEUPDATE_CHECK;
			m_globalNames["OnlineUpdate_auto"] = OXOGlobalProperties.DEFAULT_ONLINEUPDATE_AUTO;
			m_globalNames["User_vmailNotificationOptions"] = OXOGlobalProperties.DEFAULT_VMAIL_NOTIFICATION_OPTIONS;
			m_globalNames["OXO_customerIDName"] = OXOGlobalProperties.OXO_CUSTOMER_ID_NAME;
			m_globalNames["OXO_customerIDAddress"] = OXOGlobalProperties.OXO_CUSTOMER_ID_ADDRESS;
			m_globalNames["OXO_customerIDPerson"] = OXOGlobalProperties.OXO_CUSTOMER_ID_PERSON;
			m_globalNames["OXO_customerIDTelephone"] = OXOGlobalProperties.OXO_CUSTOMER_PHONE;
			m_globalNames["OXO_customerIDFax"] = OXOGlobalProperties.OXO_CUSTOMER_FAX;
			m_globalNames["VoIPBoardAddress"] = OXOGlobalProperties.VOIP_BOARD_ADDRESS;
		}

		public CaocCentralServices()
		{
			// ApplicationName from the assembly's settings file identifies this client to the PBX.
			// An empty value, which also covers a missing file, falls back to Wizard.
			m_app = new AssemblySettings(Assembly.GetExecutingAssembly())["ApplicationName"];
			if (m_app.Length == 0)
				m_app = "Wizard";
		}

		/// <summary>The service wrapper of the current API version, pointed at the PBX.</summary>
		private XmlOxoService Service
		{
			get
			{
				if (m_service == null)
				{
					// The factory's default Url supplies only its path. The scheme, host and port
					// come from SetConnectionParameters2, so the wrapper must be dropped after any
					// of those change.
					m_service = new OxoServiceFactory(m_version).CreateXmlOxoService();
					string path = new Uri(m_service.Url).AbsolutePath;
					m_service.Url = (m_https ? "https" : "http") + "://" + m_address + ":" + m_port + path;
					m_service.Timeout = m_timeout;
				}
				return m_service;
			}
		}

		/// <summary>
		/// Run's callback returns a result code. Any exception it throws is traced and turned into
		/// a code by RallarexError.ManageException instead of reaching the COM caller.
		/// </summary>
		private delegate int Call();

		/// <summary>Runs a call, turning its exceptions into error codes.</summary>
		private static int Run(string name, Call call)
		{
			try
			{
				int ret = call();
				RallarexTrace.Trace(name + " returned " + ret);
				return ret;
			}
			catch (Exception ex)
			{
				RallarexTrace.Trace(name + " failed");
				return RallarexError.ManageException(ex);
			}
		}

		public int SetConnectionParameters2(string address, int port, bool https, int timeout)
		{
			// A null or blank address is refused before any state changes. Otherwise the trimmed
			// address is stored and the wrapper is dropped, so the next call uses the new
			// endpoint.
			if (address == null || address.Trim().Length == 0)
				return RallarexError.REJ_CS_UNVALID_HOSTNAME;
			m_address = address.Trim();
			m_port = port;
			m_https = https;
			m_timeout = timeout;
			m_service = null;
			// ServicePointManager.CertificatePolicy is process-wide, so this policy applies to
			// every later request in the process.
			if (https)
				ServicePointManager.CertificatePolicy = new CSCertificatePolicy();
			RallarexTrace.Trace("SetConnectionParameters2 " + m_address + ":" + port + (https ? " https" : " http"));
			return RallarexError.TSA_SUCCESS;
		}

		public int GetCapabilities(ref long caps)
		{
			// Anonymous methods can't capture ref parameters, so the result is gathered in a local
			// and copied out; it stays 0 when the call fails.
			long found = 0;
			int ret = Run("GetCapabilities", delegate
			{
				// The PBX is asked which API version it offers to this application. The wrapper is
				// then dropped so that the next call builds one for that version.
				m_version = OxoServiceVersion.FromAPIVersion(Service.getAPIVersionFromApp(m_app));
				m_service = null;
				// Only the current API serves the user list, the login and the global properties.
				found = m_version == OxoServiceVersion.VERSION_2 ? CS_CAPS_GLOBAL : 0;
				return RallarexError.TSA_SUCCESS;
			});
			caps = found;
			return ret;
		}

		public int GetUsers(ref int count)
		{
			int found = 0;
			int ret = Run("GetUsers", delegate
			{
				// This is the application-level call, so no login is needed; the list is kept for
				// ReadUserAt, and count stays 0 on any failure.
				OXOGlobalPropertiesResult result = Service.getOXOGlobalPropertiesFromApp(m_app);
				if (result.status.code != 0)
					return result.status.code;
				// A PBX on API version 1 yields an empty list rather than null.
				m_users = result.oxoGlobalProperties.getShortOXOUsers();
				found = m_users.Length;
				return RallarexError.TSA_SUCCESS;
			});
			count = found;
			return ret;
		}

		public int ReadUserAt(int index, CSUser user)
		{
			// Valid only after a successful GetUsers; index runs from 0 to count - 1.
			if (m_users == null || index < 0 || index >= m_users.Length)
				return RallarexError.REJ_CS_INDEX_OUT_OF_RANGE;
			user.FirstName = m_users[index].getFieldValueString(ShortOXOUser.FIRST_NAME) ?? string.Empty;
			user.LastName = m_users[index].getFieldValueString(ShortOXOUser.NAME) ?? string.Empty;
			user.EDN = m_users[index].getFieldValueString(ShortOXOUser.MAIN_NUMBER) ?? string.Empty;
			return RallarexError.TSA_SUCCESS;
		}

		public int LoginUser(string login, string password)
		{
			return Run("LoginUser", delegate
			{
				OXOLoginResult result = Service.login(login, password);
				int code = result.status.code;
				// A password that must be changed still opens a session, which ChangePassword then
				// uses together with this login.
				if (code == RallarexError.TSA_SUCCESS || code == RallarexError.REJ_PASSWORD_TO_CHANGE)
				{
					m_sessionId = result.sessionId;
					m_login = login;
				}
				return code;
			});
		}

		public int ChangePassword(string oldPassword, string newPassword)
		{
			if (m_sessionId == null)
				return RallarexError.REJ_CS_SESSIONID_IS_NULL;
			return Run("ChangePassword", delegate
			{
				return Service.changePassword(m_sessionId, m_login, oldPassword, newPassword).code;
			});
		}

		/// <summary>
		/// Lets a caller reuse a session obtained elsewhere. Pair it with SetSessionUser so that
		/// ChangePassword and the profile calls have a login.
		/// </summary>
		public int SetSessionId(string sessionId)
		{
			if (sessionId == null || sessionId.Length == 0)
				return RallarexError.REJ_CS_SESSIONID_IS_NULL;
			m_sessionId = sessionId;
			return RallarexError.TSA_SUCCESS;
		}

		public int SetSessionUser(string login)
		{
			if (login == null || login.Length == 0)
				return RallarexError.REJ_CS_UNVALID_LOGIN;
			m_login = login;
			return RallarexError.TSA_SUCCESS;
		}

		public int GetGlobalProperties()
		{
			return Run("GetGlobalProperties", delegate
			{
				OXOGlobalPropertiesResult result = m_sessionId == null
					? Service.getOXOGlobalPropertiesFromApp(m_app)
					: Service.getOXOGlobalProperties(m_sessionId);
				// The cache is replaced only on success or a password-to-change answer; otherwise
				// the earlier copy stays readable.
				if (result.status.code == RallarexError.TSA_SUCCESS || result.status.code == RallarexError.REJ_PASSWORD_TO_CHANGE)
					m_globalProperties = result.oxoGlobalProperties;
				return result.status.code;
			});
		}

		public int GetUserProperties()
		{
			if (m_sessionId == null)
				return RallarexError.REJ_CS_SESSIONID_IS_NULL;
			return Run("GetUserProperties", delegate
			{
				// The request object is built for the current API version, like the wrapper from
				// Service.
				getOXOuserProfileInvoke invoke = new OxoServiceFactory(m_version).CreategetOXOuserProfileInvoke();
				invoke.sessionId = m_sessionId;
				invoke.loginName = m_login;
				OXOuserProfileResult result = Service.getOXOUserProfile(invoke);
				// A successful answer replaces the cached profile and discards writes not yet
				// committed; a failed answer keeps the old profile.
				if (result.status.code == RallarexError.TSA_SUCCESS)
					m_userProfile = result.oxoUserProfile;
				return result.status.code;
			});
		}

		/// <summary>Reads a field as the given type: a string, or an integer from a numeric field or the voicemail options.</summary>
		private static int ReadField(Service.FieldAccessor fields, string field, bool asString, ref object value)
		{
			// Null means the matching Get*Properties call has not succeeded yet.
			if (fields == null)
				return RallarexError.REJ_CS_PROPERTY_NOT_RETRIEVED;
			// The name is matched case-sensitively against the public fields of the
			// version-specific inner object.
			FieldInfo info = field == null ? null : fields.m_inner.GetType().GetField(field);
			if (info == null)
				return RallarexError.REJ_CS_PROPERTY_NAME_NOT_EXIST;
			object raw = info.GetValue(fields.m_inner);
			// The options structure is recognized by its type name rather than by its type, so the
			// structure of any API version matches; it is then read as a flag number.
			if (raw != null && raw.GetType().Name == typeof(OxoService.NotifyVoiceMailOptions).Name)
				raw = VoiceMailFlags(raw);
			// A string request needs a string field. An integer request needs a non-string field
			// that holds an int or a long after that conversion. So the voicemail options read as
			// an integer but not as a string.
			if (asString != (info.FieldType == typeof(string)) || (!asString && !(raw is long || raw is int)))
				return RallarexError.REJ_CS_PROPERTY_INCOMPATIBLE_TYPE;
			// A null string becomes empty, and a number is narrowed to int.
			value = asString ? (raw ?? string.Empty) : Convert.ToInt32(raw);
			return RallarexError.TSA_SUCCESS;
		}

		/// <summary>The voicemail notification options as one number, a bit per flag in the structure's order.</summary>
		private static int VoiceMailFlags(object options)
		{
			// Example: with notify and attachment set and the others clear, the result is 1 | 4 =
			// 5.
			int flags = 0;
			for (int bit = 0; bit < m_voiceMailFlags.Length; bit++)
				if ((bool)options.GetType().GetField(m_voiceMailFlags[bit]).GetValue(options))
					flags |= 1 << bit;
			return flags;
		}

		private int ReadProperty<T>(bool global, string name, ref T value, ref int availability)
		{
			// Global names go through m_globalNames, while user names are used as field names
			// directly. A null name reaches ReadField as null and is reported as not existing.
			string field = global ? (name == null ? null : m_globalNames[name] as string) : name;
			object read = null;
			// The cast gives both branches the common base type that the conditional operator
			// needs; T chooses string or integer reading.
			int ret = ReadField(global ? (Service.FieldAccessor)m_globalProperties : m_userProfile, field, typeof(T) == typeof(string), ref read);
			if (ret == RallarexError.TSA_SUCCESS)
			{
				// read holds a string or a boxed int that matches T.
				value = (T)read;
				// value and availability stay unchanged when the read fails.
				availability = global ? PROPERTY_READ : PROPERTY_READ | PROPERTY_WRITE;
			}
			return ret;
		}

		public int ReadGlobalPropertyString(string name, ref string value, ref int availability)
		{
			return ReadProperty(true, name, ref value, ref availability);
		}

		public int ReadGlobalPropertyInt(string name, ref int value, ref int availability)
		{
			return ReadProperty(true, name, ref value, ref availability);
		}

		public int ReadUserPropertyString(string name, ref string value, ref int availability)
		{
			return ReadProperty(false, name, ref value, ref availability);
		}

		public int ReadUserPropertyInt(string name, ref int value, ref int availability)
		{
			return ReadProperty(false, name, ref value, ref availability);
		}

		private int WriteUserProperty(string name, bool asString, object value)
		{
			object current = null;
			// Reading first checks that a profile is loaded, that the field exists and that its
			// type fits the request.
			int ret = ReadField(m_userProfile, name, asString, ref current);
			// The voicemail options read as a number, but their field holds a structure.
			if (ret == RallarexError.TSA_SUCCESS && !asString && !(m_userProfile.getFieldValue(name) is long))
				ret = RallarexError.REJ_CS_PROPERTY_INCOMPATIBLE_TYPE;
			if (ret == RallarexError.TSA_SUCCESS)
				m_userProfile.setFieldValue(name, asString ? value : Convert.ToInt64(value));
			return ret;
		}

		public int WriteUserPropertyInt(string name, int value)
		{
			return WriteUserProperty(name, false, value);
		}

		public int WriteUserPropertyString(string name, string value)
		{
			return WriteUserProperty(name, true, value);
		}

		public int CommitUserProperties()
		{
			// Sends the cached profile, with every write made since GetUserProperties, under the
			// stored session and login.
			if (m_userProfile == null)
				return RallarexError.REJ_CS_PROPERTY_NOT_RETRIEVED;
			return Run("CommitUserProperties", delegate
			{
				setOXOUserProfileInvoke invoke = new OxoServiceFactory(m_version).CreatesetOXOUserProfileInvoke();
				invoke.sessionId = m_sessionId;
				invoke.loginName = m_login;
				invoke.oxoUserProfile = m_userProfile;
				return Service.setOXOUserProfile(invoke).status.code;
			});
		}

		/// <summary>Checks that the given port of the PBX accepts a connection.</summary>
		public int TestConnectionParameters(int port, bool https, ref string lastError)
		{
			// Opens a plain TCP connection to the stored address, so it needs
			// SetConnectionParameters2 first but neither a session nor the service wrapper.
			lastError = string.Empty;
			if (m_address == null)
				return RallarexError.REJ_CS_UNVALID_HOSTNAME;
			using (TcpClient client = new TcpClient())
			{
				try
				{
					IAsyncResult pending = client.BeginConnect(m_address, port, null, null);
					// Waits at most m_timeout milliseconds; disposing the client at the end of the
					// using block abandons an attempt that is still pending.
					if (!pending.AsyncWaitHandle.WaitOne(m_timeout))
					{
						lastError = RallarexError.GetMessageFromError(RallarexError.REJ_CS_TIMEOUT_EXPIRED);
						return RallarexError.REJ_CS_TIMEOUT_EXPIRED;
					}
					// EndConnect throws if the connection was refused or failed, and the catch
					// below then reports the exception's message.
					client.EndConnect(pending);
					return RallarexError.TSA_SUCCESS;
				}
				catch (Exception ex)
				{
					lastError = ex.Message;
					RallarexTrace.Trace("TestConnectionParameters " + m_address + ":" + port + " " + ex.Message);
					return RallarexError.REJ_CS_CONNECTION_FAILED;
				}
			}
		}
	}
}
