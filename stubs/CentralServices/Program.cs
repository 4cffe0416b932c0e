// Stand-in for the PBX's Central Services (a device we do not rebuild): a small program serving
// the SOAP service that the library's proxy calls, over http and https on this machine, from a
// data file of users and global properties that it loads at start and writes back on each change.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml;
using System.Xml.Serialization;
using GallaRen.OxoService;

namespace CentralServicesStandIn
{
    /// <summary>One user of the PBX: his profile, state and password.</summary>
    public class PbxUser
    {
        public OXOuserProfile Profile;
        public OXOUserState State;
        public string Password;
        public bool PasswordToChange;
        public int BadPasswords;
    }

    /// <summary>The data file: the global properties, the network and the users.</summary>
    [XmlRoot("Pbx")]
    public class PbxData
    {
        public OXOGlobalProperties Global;
        public NetworkGlobalProperties Network;
        public long TimeOffsetSeconds;
        public List<PbxUser> Users = new List<PbxUser>();
    }

    public class Program
    {
        public const int OK = 0, UNKNOWN_USER = 4, BAD_PASSWORD = 8, PASSWORD_TO_CHANGE = 29, LOCKED = 38, BAD_SESSION = 55, REFUSED = 1;
        public const int LOCK_AFTER_BAD_PASSWORDS = 3;
        public const string LICENCE_REFUSED = "No application licence on this PBX";

        private readonly string m_dataFile;
        private PbxData m_data;
        private readonly Dictionary<string, string> m_sessions = new Dictionary<string, string>();
        private readonly Dictionary<string, Operation> m_operations = new Dictionary<string, Operation>();
        private readonly object m_lock = new object();

        private class Operation
        {
            public MethodInfo Method;
            public XmlSerializer Request;
            public XmlSerializer Response;
        }

        public static int Main(string[] args)
        {
            string data = "pbx-data.xml";
            int http = 80, https = 443;
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                switch (args[i])
                {
                    case "--data": data = args[i + 1]; break;
                    case "--http": http = int.Parse(args[i + 1]); break;
                    case "--https": https = int.Parse(args[i + 1]); break;
                }
            }
            Program program = new Program(data);
            HttpListener listener = new HttpListener();
            foreach (string host in new[] { "127.0.0.1", "localhost" })
            {
                if (http > 0) listener.Prefixes.Add("http://" + host + ":" + http + "/");
                if (https > 0) listener.Prefixes.Add("https://" + host + ":" + https + "/");
            }
            listener.Start();
            Console.WriteLine("Central Services stand-in ready: http " + http + ", https " + https + ", data " + Path.GetFullPath(data));
            while (listener.IsListening)
            {
                HttpListenerContext context = listener.GetContext();
                ThreadPool.QueueUserWorkItem(delegate { program.Serve(context); });
            }
            return 0;
        }

        public Program(string dataFile)
        {
            m_dataFile = dataFile;
            using (Stream s = File.OpenRead(dataFile))
                m_data = (PbxData)new XmlSerializer(typeof(PbxData)).Deserialize(s);
            BuildSerializers();
        }

        /// <summary>One request and one response serializer per operation of the proxy, built at once.</summary>
        private void BuildSerializers()
        {
            WebServiceBindingAttribute binding = (WebServiceBindingAttribute)Attribute.GetCustomAttribute(typeof(XmlOxoService), typeof(WebServiceBindingAttribute));
            SoapReflectionImporter importer = new SoapReflectionImporter(binding.Namespace + "/encodedTypes");
            importer.IncludeTypes(typeof(XmlOxoService));
            List<XmlMapping> mappings = new List<XmlMapping>();
            List<MethodInfo> methods = new List<MethodInfo>();
            foreach (MethodInfo method in typeof(XmlOxoService).GetMethods())
            {
                SoapRpcMethodAttribute rpc = (SoapRpcMethodAttribute)Attribute.GetCustomAttribute(method, typeof(SoapRpcMethodAttribute));
                if (rpc == null || method.ReturnType == typeof(void))
                    continue;
                XmlReflectionMember[] parameters = method.GetParameters().Select(p => new XmlReflectionMember { MemberName = p.Name, MemberType = p.ParameterType }).ToArray();
                SoapElementAttribute result = (SoapElementAttribute)method.ReturnTypeCustomAttributes.GetCustomAttributes(typeof(SoapElementAttribute), false)[0];
                XmlReflectionMember answer = new XmlReflectionMember { MemberName = result.ElementName, MemberType = method.ReturnType, SoapAttributes = new SoapAttributes() };
                answer.SoapAttributes.SoapElement = new SoapElementAttribute(result.ElementName);
                XmlMembersMapping request = importer.ImportMembersMapping(method.Name, rpc.RequestNamespace, parameters, true, true);
                XmlMembersMapping response = importer.ImportMembersMapping(method.Name + "Response", rpc.ResponseNamespace, new[] { answer }, true, true);
                request.SetKey(method.Name + ":request");
                response.SetKey(method.Name + ":response");
                mappings.Add(request);
                mappings.Add(response);
                methods.Add(method);
            }
            XmlSerializer[] serializers = XmlSerializer.FromMappings(mappings.ToArray());
            for (int i = 0; i < methods.Count; i++)
                m_operations[methods[i].Name] = new Operation { Method = methods[i], Request = serializers[2 * i], Response = serializers[2 * i + 1] };
        }

        private void Serve(HttpListenerContext context)
        {
            byte[] answer;
            int status = 200;
            try
            {
                string body;
                using (StreamReader reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
                    body = reader.ReadToEnd();
                XmlTextReader xml = new XmlTextReader(new StringReader(body));
                xml.MoveToContent();
                while (xml.Read() && !(xml.NodeType == XmlNodeType.Element && xml.LocalName == "Body")) { }
                xml.Read();
                xml.MoveToContent();
                Operation operation;
                if (!m_operations.TryGetValue(xml.LocalName, out operation))
                    throw new SoapException("Unknown operation " + xml.LocalName, SoapException.ClientFaultCode);
                object[] parameters = (object[])operation.Request.Deserialize(xml);
                object result;
                lock (m_lock)
                    result = GetType().GetMethod(operation.Method.Name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(this, parameters);
                answer = Envelope(w => operation.Response.Serialize(w, new object[] { result }, null, "http://schemas.xmlsoap.org/soap/encoding/"));
            }
            catch (Exception ex)
            {
                Exception cause = ex is TargetInvocationException ? ex.InnerException : ex;
                status = 500;
                answer = Envelope(w =>
                {
                    w.WriteStartElement("soap", "Fault", "http://schemas.xmlsoap.org/soap/envelope/");
                    w.WriteElementString("faultcode", cause is SoapException ? "soap:Client" : "soap:Server");
                    w.WriteElementString("faultstring", cause.Message);
                    w.WriteElementString("detail", "");
                    w.WriteEndElement();
                });
            }
            context.Response.StatusCode = status;
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.ContentLength64 = answer.Length;
            context.Response.OutputStream.Write(answer, 0, answer.Length);
            context.Response.Close();
        }

        private static byte[] Envelope(Action<XmlWriter> writeBody)
        {
            MemoryStream stream = new MemoryStream();
            using (XmlWriter w = XmlWriter.Create(stream, new XmlWriterSettings { Encoding = new UTF8Encoding(false) }))
            {
                w.WriteStartElement("soap", "Envelope", "http://schemas.xmlsoap.org/soap/envelope/");
                w.WriteAttributeString("xmlns", "xsi", null, "http://www.w3.org/2001/XMLSchema-instance");
                w.WriteAttributeString("xmlns", "xsd", null, "http://www.w3.org/2001/XMLSchema");
                w.WriteAttributeString("xmlns", "soapenc", null, "http://schemas.xmlsoap.org/soap/encoding/");
                w.WriteStartElement("soap", "Body", "http://schemas.xmlsoap.org/soap/envelope/");
                w.WriteAttributeString("soap", "encodingStyle", "http://schemas.xmlsoap.org/soap/envelope/", "http://schemas.xmlsoap.org/soap/encoding/");
                writeBody(w);
                w.WriteEndElement();
                w.WriteEndElement();
            }
            return stream.ToArray();
        }

        private void Save()
        {
            string temp = m_dataFile + ".new";
            m_data.Global.shortOXOUser = null;
            using (Stream s = File.Create(temp))
                new XmlSerializer(typeof(PbxData)).Serialize(s, m_data);
            File.Copy(temp, m_dataFile, true);
            File.Delete(temp);
        }

        private static RallarexStatus Status(int code, string label)
        {
            return new RallarexStatus { code = code, label = label };
        }

        private static readonly RallarexStatus Done = Status(OK, "OK");
        private static readonly RallarexStatus BadSession = Status(BAD_SESSION, "Bad session id");

        private PbxUser FindUser(string login)
        {
            return m_data.Users.FirstOrDefault(u => login != null && (u.Profile.loginName == login || u.Profile.mainNumber == login));
        }

        /// <summary>The user of a valid session, or null.</summary>
        private PbxUser SessionUser(string sessionId)
        {
            string login;
            return sessionId != null && m_sessions.TryGetValue(sessionId, out login) ? FindUser(login) : null;
        }

        private OXOGlobalProperties GlobalWithUsers()
        {
            m_data.Global.shortOXOUser = m_data.Users.Select(u => new ShortOXOUser
            {
                name = u.Profile.name, firstName = u.Profile.firstName, loginName = u.Profile.loginName,
                mainNumber = u.Profile.mainNumber, site = u.Profile.site, pwdStatus = u.PasswordToChange ? 1 : 0,
            }).ToArray();
            return m_data.Global;
        }

        // The operations, named as the proxy's methods.

        private string getAPIVersion(string sessionId) { return m_data.Global.api_version; }

        private string getAPIVersionFromApp(string app) { return m_data.Global.api_version; }

        private OXOGlobalPropertiesResult getOXOGlobalPropertiesFromApp(string app)
        {
            return new OXOGlobalPropertiesResult { status = Done, oxoGlobalProperties = GlobalWithUsers() };
        }

        private OXOGlobalPropertiesResult getOXOGlobalProperties(string sessionId)
        {
            if (SessionUser(sessionId) == null)
                return new OXOGlobalPropertiesResult { status = BadSession };
            return getOXOGlobalPropertiesFromApp(null);
        }

        private RallarexStatus setOXOGlobalProperties(OXOGlobalPropertiesInvoke invoke)
        {
            if (SessionUser(invoke.sessionId) == null)
                return BadSession;
            invoke.oxoGlobalProperties.shortOXOUser = null;
            m_data.Global = invoke.oxoGlobalProperties;
            Save();
            return Done;
        }

        private OXOLoginResult login(string loginName, string password)
        {
            PbxUser user = FindUser(loginName);
            if (user == null)
                return new OXOLoginResult { status = Status(UNKNOWN_USER, "Unknown user") };
            if (user.BadPasswords >= LOCK_AFTER_BAD_PASSWORDS)
                return new OXOLoginResult { status = Status(LOCKED, "Login is blocked") };
            if (user.Password != password)
            {
                user.BadPasswords++;
                Save();
                return new OXOLoginResult { status = user.BadPasswords >= LOCK_AFTER_BAD_PASSWORDS ? Status(LOCKED, "Login is blocked") : Status(BAD_PASSWORD, "Bad password") };
            }
            user.BadPasswords = 0;
            Save();
            string session = Guid.NewGuid().ToString("N");
            m_sessions[session] = user.Profile.loginName;
            return new OXOLoginResult { status = user.PasswordToChange ? Status(PASSWORD_TO_CHANGE, "Password to change") : Done, sessionId = session };
        }

        private RallarexStatus changePassword(string sessionId, string loginName, string oldPassword, string newPassword)
        {
            PbxUser user = SessionUser(sessionId);
            if (user == null)
                return BadSession;
            if (user.Password != oldPassword)
                return Status(BAD_PASSWORD, "Bad password");
            user.Password = newPassword;
            user.PasswordToChange = false;
            Save();
            return Done;
        }

        private OXOuserProfileResult getOXOUserProfile(getOXOuserProfileInvoke invoke)
        {
            PbxUser caller = SessionUser(invoke.sessionId);
            if (caller == null)
                return new OXOuserProfileResult { status = BadSession };
            PbxUser user = FindUser(invoke.loginName ?? caller.Profile.loginName);
            return user == null
                ? new OXOuserProfileResult { status = Status(UNKNOWN_USER, "Unknown user") }
                : new OXOuserProfileResult { status = Done, oxoUserProfile = user.Profile };
        }

        private OXOuserProfileResult getOXOUserProfileFromApp(OXOUserFromAppInvoke app)
        {
            PbxUser user = FindUser(app.loginName);
            return user == null
                ? new OXOuserProfileResult { status = Status(UNKNOWN_USER, "Unknown user") }
                : new OXOuserProfileResult { status = Done, oxoUserProfile = user.Profile };
        }

        private AdminStatus setOXOUserProfile(setOXOUserProfileInvoke invoke)
        {
            PbxUser caller = SessionUser(invoke.sessionId);
            if (caller == null)
                return new AdminStatus { status = new GallaRen.OxoService.Status { code = BAD_SESSION, label = "Bad session id" } };
            PbxUser user = FindUser(invoke.loginName ?? caller.Profile.loginName);
            if (user == null)
                return new AdminStatus { status = new GallaRen.OxoService.Status { code = UNKNOWN_USER, label = "Unknown user" } };
            user.Profile = invoke.oxoUserProfile;
            Save();
            return new AdminStatus { status = new GallaRen.OxoService.Status { code = OK, label = "OK" } };
        }

        private GetOXOUserStateResult UserState(PbxUser user)
        {
            if (user == null)
                return new GetOXOUserStateResult { status = Status(UNKNOWN_USER, "Unknown user") };
            if (user.State == null)
                user.State = new OXOUserState { name = user.Profile.name, firstName = user.Profile.firstName, loginName = user.Profile.loginName, mainNumber = user.Profile.mainNumber, staticState = new RallarexStaticState { forwardState = new RallarexForwardState() }, nomadicState = new NomadicState() };
            return new GetOXOUserStateResult { status = Done, oxoUserState = user.State };
        }

        private GetOXOUserStateResult getOXOUserState(GetOXOUserStateInvoke invoke)
        {
            PbxUser caller = SessionUser(invoke.sessionId);
            return caller == null ? new GetOXOUserStateResult { status = BadSession } : UserState(FindUser(invoke.loginName ?? caller.Profile.loginName));
        }

        private GetOXOUserStateResult getOXOUserStateFromApp(OXOUserFromAppInvoke app)
        {
            return UserState(FindUser(app.loginName));
        }

        private RallarexStatus setOXOUserState(SetOXOUserStateInvoke invoke)
        {
            PbxUser caller = SessionUser(invoke.sessionId);
            if (caller == null)
                return BadSession;
            PbxUser user = FindUser(invoke.loginName ?? caller.Profile.loginName);
            if (user == null)
                return Status(UNKNOWN_USER, "Unknown user");
            user.State = invoke.oxoUserState;
            Save();
            return Done;
        }

        private OXOTimeResult getOXOTime(DateTime remoteTime)
        {
            DateTime pbxTime = DateTime.Now.AddSeconds(m_data.TimeOffsetSeconds);
            return new OXOTimeResult { status = Done, OXOTime = pbxTime, OXODiffTime = XmlConvert.ToString(pbxTime - remoteTime) };
        }

        private RallarexStatus setOXOTime(setOXOTimeInvoke invoke)
        {
            if (SessionUser(invoke.sessionId) == null)
                return BadSession;
            m_data.TimeOffsetSeconds = (long)(invoke.OXOTime - DateTime.Now).TotalSeconds;
            Save();
            return Done;
        }

        private GetNetworkGlobalPropertiesResult getNetworkGlobalPropertiesFromApp(string app)
        {
            return new GetNetworkGlobalPropertiesResult { status = Done, networkGlobalProperties = m_data.Network };
        }

        private GetNetworkGlobalPropertiesResult getNetworkGlobalProperties(string sessionId)
        {
            return SessionUser(sessionId) == null ? new GetNetworkGlobalPropertiesResult { status = BadSession } : getNetworkGlobalPropertiesFromApp(null);
        }

        private SetNetworkGlobalPropertiesResult setNetworkGlobalProperties(SetNetworkGlobalPropertiesInvoke invoke)
        {
            if (SessionUser(invoke.sessionId) == null)
                return new SetNetworkGlobalPropertiesResult { status = new GallaRen.OxoService.Status { code = BAD_SESSION, label = "Bad session id" } };
            m_data.Network = invoke.networkGlobalProperties;
            Save();
            return new SetNetworkGlobalPropertiesResult { status = new GallaRen.OxoService.Status { code = OK, label = "OK" } };
        }

        // The application licences: this PBX has none to give.

        private RallarexGetLicenseResult GetLicense(string sessionId)
        {
            return new RallarexGetLicenseResult { status = Status(REFUSED, LICENCE_REFUSED), result = RallarexLicenseResultInfo.LICENSE_REFUSED };
        }

        private RallarexStatus FreeLicense(string sessionId)
        {
            return Status(REFUSED, LICENCE_REFUSED);
        }

        private RallarexLicenseAppInfo GetLicenseInfo(string sessionId, ushort licType, ushort licId)
        {
            return new RallarexLicenseAppInfo { status = Status(REFUSED, LICENCE_REFUSED) };
        }
    }
}
