/*
 * Provides a SOAP client over HTTP together with the SOAP-encoded types it sends and receives.
 * XmlOxoService inherits SoapHttpClientProtocol. Each operation has a blocking method that calls
 * Invoke with the operation name and one argument, plus a Begin/End pair that runs the same call
 * asynchronously. Both paths cast the single returned part to the declared type. The type classes
 * share names with those in GallaRen.OxoService but bind to a different namespace, some hold fewer
 * fields, and OXOTime is a plain string. Transport failures surface as WebException, which
 * RallarexError.ManageException turns into codes.
 */
namespace GallaRen.OxoServiceOXO400 {
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    
    
    /// <summary>
    /// DebuggerStepThrough makes the debugger step over these methods. The binding attribute names
    /// the SOAP binding and its namespace. SoapInclude registers RejectedLine so the serializer
    /// knows that type when it appears as array items in AdminStatus.content.
    /// </summary>
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="XmlOxoServiceSoap", Namespace="http://xmlapi.lormevan.com/oxo")]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(RejectedLine))]
    public class XmlOxoService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// The default endpoint is a local address; callers set Url before the first call to reach
        /// a real host.
        /// </summary>
        public XmlOxoService() {
            this.Url = "http://localhost:8080/services/XMLOxo";
        }
        
        /// <summary>
        /// All five operations send the same SOAPAction, privateOxo, so the server tells them apart
        /// by the RPC request element, which takes the operation name passed to Invoke. The return
        /// attribute names the response part result; the two set operations read status instead.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.lormevan.com/oxo", ResponseNamespace="http://xmlapi.lormevan.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public OXOGlobalPropertiesResult getOXOGlobalProperties(string sessionId) {
            // Invoke serializes the argument in RPC encoded form, sends it and waits for the
            // reply. A SOAP fault is thrown as SoapException and a transport failure as
            // WebException.
            object[] results = this.Invoke("getOXOGlobalProperties", new object[] {
                        sessionId});
            return ((OXOGlobalPropertiesResult)(results[0]));
        }
        
        /// <summary>
        /// Starts the same call without blocking; callback runs when it completes, and asyncState
        /// is handed back through the IAsyncResult.
        /// </summary>
        public System.IAsyncResult BegingetOXOGlobalProperties(string sessionId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getOXOGlobalProperties", new object[] {
                        sessionId}, callback, asyncState);
        }
        
        /// <summary>
        /// Needs the IAsyncResult from the matching Begin call; it waits for the reply and rethrows
        /// any failure of the call.
        /// </summary>
        public OXOGlobalPropertiesResult EndgetOXOGlobalProperties(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((OXOGlobalPropertiesResult)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.lormevan.com/oxo", ResponseNamespace="http://xmlapi.lormevan.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public RallarexStatus setOXOGlobalProperties(OXOGlobalPropertiesInvoke invoke) {
            object[] results = this.Invoke("setOXOGlobalProperties", new object[] {
                        invoke});
            return ((RallarexStatus)(results[0]));
        }
        
        public System.IAsyncResult BeginsetOXOGlobalProperties(OXOGlobalPropertiesInvoke invoke, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("setOXOGlobalProperties", new object[] {
                        invoke}, callback, asyncState);
        }
        
        public RallarexStatus EndsetOXOGlobalProperties(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RallarexStatus)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.lormevan.com/oxo", ResponseNamespace="http://xmlapi.lormevan.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public OXOTimeResult getOXOTime(string remoteTime) {
            object[] results = this.Invoke("getOXOTime", new object[] {
                        remoteTime});
            return ((OXOTimeResult)(results[0]));
        }
        
        public System.IAsyncResult BegingetOXOTime(string remoteTime, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getOXOTime", new object[] {
                        remoteTime}, callback, asyncState);
        }
        
        public OXOTimeResult EndgetOXOTime(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((OXOTimeResult)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.lormevan.com/oxo", ResponseNamespace="http://xmlapi.lormevan.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public OXOuserProfileResult getOXOUserProfile(getOXOuserProfileInvoke invoke) {
            object[] results = this.Invoke("getOXOUserProfile", new object[] {
                        invoke});
            return ((OXOuserProfileResult)(results[0]));
        }
        
        public System.IAsyncResult BegingetOXOUserProfile(getOXOuserProfileInvoke invoke, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getOXOUserProfile", new object[] {
                        invoke}, callback, asyncState);
        }
        
        public OXOuserProfileResult EndgetOXOUserProfile(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((OXOuserProfileResult)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.lormevan.com/oxo", ResponseNamespace="http://xmlapi.lormevan.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public AdminStatus setOXOUserProfile(setOXOUserProfileInvoke invoke) {
            object[] results = this.Invoke("setOXOUserProfile", new object[] {
                        invoke});
            return ((AdminStatus)(results[0]));
        }
        
        public System.IAsyncResult BeginsetOXOUserProfile(setOXOUserProfileInvoke invoke, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("setOXOUserProfile", new object[] {
                        invoke}, callback, asyncState);
        }
        
        public AdminStatus EndsetOXOUserProfile(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((AdminStatus)(results[0]));
        }
    }
    
    [System.Xml.Serialization.SoapTypeAttribute("OXOGlobalPropertiesResult", "http://xmlapi.lormevan.com/oxo")]
    public class OXOGlobalPropertiesResult {
        
        public RallarexStatus status;
        
        public OXOGlobalProperties oxoGlobalProperties;
    }
    
    /// <summary>
    /// RallarexStatus and Status have identical fields but different SOAP type names, so using one
    /// in place of the other in a declaration changes the type name the serializer expects.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("RallarexStatus", "http://xmlapi.lormevan.com/oxo")]
    public class RallarexStatus {
        
        public int code;
        
        public string label;
    }
    
    [System.Xml.Serialization.SoapTypeAttribute("RejectedLine", "http://xmlapi.lormevan.com/oxo")]
    public class RejectedLine {
        
        public string dirNumber;
        
        public string license;
    }
    
    [System.Xml.Serialization.SoapTypeAttribute("Status", "http://xmlapi.lormevan.com/oxo")]
    public class Status {
        
        public int code;
        
        public string label;
    }
    
    [System.Xml.Serialization.SoapTypeAttribute("AdminStatus", "http://xmlapi.lormevan.com/oxo")]
    public class AdminStatus {
        
        public Status status;
        
        public RejectedLine[] content;
    }
    
    [System.Xml.Serialization.SoapTypeAttribute("setOXOUserProfileInvoke", "http://xmlapi.lormevan.com/oxo")]
    public class setOXOUserProfileInvoke {
        
        public string sessionId;
        
        public string loginName;
        
        public OXOuserProfile oxoUserProfile;
    }
    
    /// <summary>
    /// This profile lacks fields found in the GallaRen.OxoService version, such as name2, site,
    /// pwdStatus and the phone numbers, so setOXOUserProfile cannot send them. The two classes are
    /// unrelated types, so moving data between them means copying field by field.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("OXOuserProfile", "http://xmlapi.lormevan.com/oxo")]
    public class OXOuserProfile {
        
        public string name;
        
        public string firstName;
        
        public string loginName;
        
        public string mainNumber;
        
        public string setType;
        
        public string tandemNumber;
        
        public string vmailNumber;
        
        public string vmailType;
        
        public string emailAddress;
        
        public string emailNotificationAddress;
        
        public NotifyVoiceMailOptions vmailNotificationOptions;
        
        public long pimphony_type;
        
        public long pimphony_profil;
        
        public long pimphony_topology;
        
        public string pimphony_macAddress;
        
        public long onlineUpdate_enabled;
        
        public long onlineUpdate_byUser;
        
        public long onlineUpdate_check;
        
        public long onlineUpdate_auto;
        
        public long onlineUpdate_toBeUpdated;
        
        public string pimphony_installedVersion;
        
        public string pimphony_currentVersion;
        
        public long pimphony_state;
        
        public long nomadic;
        
        public NotifyCallLogOptions callNotificationOptions;
        
        public long user_state;
        
        public string extension1;
        
        public string extension2;
        
        public string extension3;
    }
    
    /// <summary>
    /// bool fields stay false when their element is missing from a response, so an absent option
    /// reads as false.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("NotifyVoiceMailOptions", "http://xmlapi.lormevan.com/oxo")]
    public class NotifyVoiceMailOptions {
        
        public bool notify;
        
        public bool url;
        
        public bool attachment;
        
        public bool autodelete;
    }
    
    [System.Xml.Serialization.SoapTypeAttribute("NotifyCallLogOptions", "http://xmlapi.lormevan.com/oxo")]
    public class NotifyCallLogOptions {
        
        public bool notify;
        
        public bool incoming;
        
        public bool outgoing;
        
        /// <summary>
        /// The @ escapes the C# keyword; the element name stays internal.
        /// </summary>
        public bool @internal;
        
        public bool external;
        
        public bool unanswered;
    }
    
    [System.Xml.Serialization.SoapTypeAttribute("OXOuserProfileResult", "http://xmlapi.lormevan.com/oxo")]
    public class OXOuserProfileResult {
        
        public RallarexStatus status;
        
        public OXOuserProfile oxoUserProfile;
    }
    
    [System.Xml.Serialization.SoapTypeAttribute("getOXOuserProfileInvoke", "http://xmlapi.lormevan.com/oxo")]
    public class getOXOuserProfileInvoke {
        
        public string sessionId;
        
        public string loginName;
    }
    
    [System.Xml.Serialization.SoapTypeAttribute("OXOTimeResult", "http://xmlapi.lormevan.com/oxo")]
    public class OXOTimeResult {
        
        public RallarexStatus status;
        
        public string OXOTime;
        
        public string OXODiffTime;
    }
    
    [System.Xml.Serialization.SoapTypeAttribute("OXOGlobalPropertiesInvoke", "http://xmlapi.lormevan.com/oxo")]
    public class OXOGlobalPropertiesInvoke {
        
        public string sessionId;
        
        public OXOGlobalProperties oxoGlobalProperties;
    }
    
    /// <summary>
    /// Unlike OXOGlobalProperties in GallaRen.OxoService, this class has no guid, name, address,
    /// port, language or user list fields, so getOXOGlobalProperties here reads none of those
    /// values.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("OXOGlobalProperties", "http://xmlapi.lormevan.com/oxo")]
    public class OXOGlobalProperties {
        
        public string oxo_release;
        
        public string oxo_cpuid;
        
        public string onlineUpdate_url;
        
        public long defaultOnlineUpdate_enabled;
        
        public long defaultOnlineUpdate_byUser;
        
        public long defaultOnlineUpdate_check;
        
        public long defaultOnlineUpdate_auto;
        
        public long onlineUpdate_oneTouchUpdate;
        
        public string onlineUpdate_path;
        
        public long onlineUpdate_lan;
        
        public string pimphony_lastVersion;
        
        /// <summary>
        /// The default notification options are single long values here, while each user profile
        /// holds them as NotifyVoiceMailOptions and NotifyCallLogOptions objects.
        /// </summary>
        public long defaultVmailNotificationOptions;
        
        public long defaultCallNotificationOptions;
        
        public long defaultPimphony_profil;
        
        public long defaultPimphony_topology;
        
        public string oxo_customerIDName;
        
        public string oxo_customerIDAddress;
        
        public string oxo_customerIDPerson;
        
        public string oxo_customerPhone;
        
        public string oxo_customerFax;
        
        public string vmailNotification_server;
        
        public long vmailNotification_inService;
        
        public string voIpBoardAddress;
        
        public string extension1;
        
        public string extension2;
        
        public string extension3;
    }
}
