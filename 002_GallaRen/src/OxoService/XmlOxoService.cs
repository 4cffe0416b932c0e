/*
 * Client-side SOAP proxy for a remote service that manages nodes, global properties, user profiles
 * and states, licences and time, plus the data classes it sends and receives. Each public
 * operation packs its arguments into an object array, hands it to the framework's Invoke or
 * BeginInvoke, and casts the first returned element to the declared result type. A session string
 * from login is the first argument of most calls or of the request objects they take, while the
 * FromApp calls carry an app string instead. The data classes below the proxy are plain
 * public-field types that the SOAP serializer maps to and from encoded XML by their SoapType
 * names.
 */
namespace GallaRen.OxoService {
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System;
    using System.Web.Services.Protocols;
    using System.Web.Services;
    using System.ComponentModel;
    using GallaRen.OxoServiceWrapper;
    
    
    /// <summary>
    /// Proxy over SoapHttpClientProtocol that binds every operation to the XmlOxoServiceSoap
    /// binding; DebuggerStepThrough makes the debugger step over these wrapper bodies, and the two
    /// SoapInclude entries register RejectedLine and ShortOXOUser with the serializer even though
    /// no signature here names them.
    /// </summary>
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="XmlOxoServiceSoap", Namespace="http://xmlapi.alcatel.com/oxo")]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(RejectedLine))]
    [System.Xml.Serialization.SoapIncludeAttribute(typeof(ShortOXOUser))]
    public class XmlOxoService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Points every new instance at a local endpoint on port 8080; callers that target another
        /// host must assign Url before the first call, because each Invoke and BeginInvoke posts to
        /// whatever Url holds at that moment.
        /// </summary>
        public XmlOxoService() {
            this.Url = "http://localhost:8080/services/XmlOxo";
        }
        
        /// <summary>
        /// The first SoapRpcMethod argument becomes the SOAPAction header of the request, and the
        /// two namespaces wrap the RPC request and response elements; the return attribute names
        /// the response element that carries the result.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public OXOGlobalPropertiesResult getOXOGlobalProperties(string sessionId) {
            // Invoke finds this method's attributes by the name string, so the string must match
            // the C# method name exactly; a renamed method with a stale string fails when the call
            // is made, not at compile time.
            object[] results = this.Invoke("getOXOGlobalProperties", new object[] {
                        sessionId});
            // For RPC responses the return value sits at index 0 of the array; a null element
            // yields null, and an element of another type throws InvalidCastException here.
            return ((OXOGlobalPropertiesResult)(results[0]));
        }
        
        /// <summary>
        /// Asynchronous half of the same operation: it starts the request and returns at once,
        /// calls callback on completion and exposes asyncState through the returned
        /// IAsyncResult.AsyncState.
        /// </summary>
        public System.IAsyncResult BegingetOXOGlobalProperties(string sessionId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getOXOGlobalProperties", new object[] {
                        sessionId}, callback, asyncState);
        }
        
        /// <summary>
        /// Takes the IAsyncResult returned by BegingetOXOGlobalProperties, blocks until that
        /// request finishes, and rethrows any SOAP fault or transport error that occurred, then
        /// unwraps index 0 the same way as the synchronous call.
        /// </summary>
        public OXOGlobalPropertiesResult EndgetOXOGlobalProperties(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((OXOGlobalPropertiesResult)(results[0]));
        }
        
        /// <summary>
        /// Unlike the getters, the return value of this operation is mapped to a response element
        /// named status, so the reply is a bare RallarexStatus rather than a wrapper with status
        /// and payload.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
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
        
        /// <summary>
        /// Takes no session string, only a DateTime; because DateTime is a value type it is always
        /// serialized, and default(DateTime) goes out as its minimum value rather than being
        /// omitted.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public OXOTimeResult getOXOTime(System.DateTime remoteTime) {
            object[] results = this.Invoke("getOXOTime", new object[] {
                        remoteTime});
            return ((OXOTimeResult)(results[0]));
        }
        
        public System.IAsyncResult BegingetOXOTime(System.DateTime remoteTime, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getOXOTime", new object[] {
                        remoteTime}, callback, asyncState);
        }
        
        public OXOTimeResult EndgetOXOTime(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((OXOTimeResult)(results[0]));
        }
        
        /// <summary>
        /// Sends its whole request as one setOXOTimeInvoke object, so any session or time fields
        /// must be filled in on that object before the call.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public RallarexStatus setOXOTime(setOXOTimeInvoke invoke) {
            object[] results = this.Invoke("setOXOTime", new object[] {
                        invoke});
            return ((RallarexStatus)(results[0]));
        }
        
        public System.IAsyncResult BeginsetOXOTime(setOXOTimeInvoke invoke, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("setOXOTime", new object[] {
                        invoke}, callback, asyncState);
        }
        
        public RallarexStatus EndsetOXOTime(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RallarexStatus)(results[0]));
        }
        
        /// <summary>
        /// Request and result types are specific to user profiles; the result type is the same one
        /// that getOXOUserProfileFromApp returns, so callers can share handling between the two.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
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

        /// <summary>
        /// Returns AdminStatus, a different type from the RallarexStatus used by the other setters,
        /// so status-handling code written for RallarexStatus cannot take this reply unchanged.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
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
        
        /// <summary>
        /// Carries its own SOAPAction of GetLicense instead of the privateOxo action shared by most
        /// operations, and sends only the session string.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("GetLicense", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public RallarexGetLicenseResult GetLicense(string sessionId) {
            object[] results = this.Invoke("GetLicense", new object[] {
                        sessionId});
            return ((RallarexGetLicenseResult)(results[0]));
        }
        
        public System.IAsyncResult BeginGetLicense(string sessionId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetLicense", new object[] {
                        sessionId}, callback, asyncState);
        }
        
        public RallarexGetLicenseResult EndGetLicense(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RallarexGetLicenseResult)(results[0]));
        }
        
        /// <summary>
        /// Sends the FreeLicense SOAPAction with the session string and answers with a
        /// RallarexStatus wrapped under a result element.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("FreeLicense", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public RallarexStatus FreeLicense(string sessionId) {
            object[] results = this.Invoke("FreeLicense", new object[] {
                        sessionId});
            return ((RallarexStatus)(results[0]));
        }
        
        public System.IAsyncResult BeginFreeLicense(string sessionId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("FreeLicense", new object[] {
                        sessionId}, callback, asyncState);
        }
        
        public RallarexStatus EndFreeLicense(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RallarexStatus)(results[0]));
        }
        
        /// <summary>
        /// Takes two ushort values beside the session, so each is limited to 0 through 65535 on the
        /// client side before any server check.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("FreeLicense", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public RallarexLicenseAppInfo GetLicenseInfo(string sessionId, ushort licType, ushort licId) {
            // Arguments are sent positionally in RPC style: for licType 2 and licId 7 the array is
            // {sessionId, 2, 7}, and reordering these entries would send the values under the
            // wrong parameter slots.
            object[] results = this.Invoke("GetLicenseInfo", new object[] {
                        sessionId,
                        licType,
                        licId});
            return ((RallarexLicenseAppInfo)(results[0]));
        }
        
        public System.IAsyncResult BeginGetLicenseInfo(string sessionId, ushort licType, ushort licId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetLicenseInfo", new object[] {
                        sessionId,
                        licType,
                        licId}, callback, asyncState);
        }
        
        public RallarexLicenseAppInfo EndGetLicenseInfo(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RallarexLicenseAppInfo)(results[0]));
        }

        /// <summary>
        /// Returns a plain string rather than a status wrapper, so there is no status code to
        /// inspect and server errors reach the caller only as exceptions thrown by Invoke.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public string getAPIVersion(string sessionId) {
            object[] results = this.Invoke("getAPIVersion", new object[] {
                        sessionId});
            // A missing or nil result element comes back as null, which the string cast passes
            // through unchanged.
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BegingetAPIVersion(string sessionId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getAPIVersion", new object[] {
                        sessionId}, callback, asyncState);
        }
        
        public string EndgetAPIVersion(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Result bundles a RallarexStatus with a NetworkGlobalProperties object holding the
        /// topology value, an API version string and the node array.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public GetNetworkGlobalPropertiesResult getNetworkGlobalProperties(string sessionId) {
            object[] results = this.Invoke("getNetworkGlobalProperties", new object[] {
                        sessionId});
            return ((GetNetworkGlobalPropertiesResult)(results[0]));
        }
        
        public System.IAsyncResult BegingetNetworkGlobalProperties(string sessionId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getNetworkGlobalProperties", new object[] {
                        sessionId}, callback, asyncState);
        }
        
        public GetNetworkGlobalPropertiesResult EndgetNetworkGlobalProperties(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((GetNetworkGlobalPropertiesResult)(results[0]));
        }
        
        /// <summary>
        /// Its result wraps the separate Status class, not RallarexStatus, even though both hold
        /// the same code and label fields; the serializer treats them as distinct encoded types.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public SetNetworkGlobalPropertiesResult setNetworkGlobalProperties(SetNetworkGlobalPropertiesInvoke invoke) {
            object[] results = this.Invoke("setNetworkGlobalProperties", new object[] {
                        invoke});
            return ((SetNetworkGlobalPropertiesResult)(results[0]));
        }
        
        public System.IAsyncResult BeginsetNetworkGlobalProperties(SetNetworkGlobalPropertiesInvoke invoke, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("setNetworkGlobalProperties", new object[] {
                        invoke}, callback, asyncState);
        }
        
        public SetNetworkGlobalPropertiesResult EndsetNetworkGlobalProperties(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((SetNetworkGlobalPropertiesResult)(results[0]));
        }
        
        /// <summary>
        /// Sends an OXONode inside AddNodeInvoke and gets back AddResult, which pairs a
        /// RallarexStatus with a guid string.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public AddResult addNode(AddNodeInvoke invoke) {
            object[] results = this.Invoke("addNode", new object[] {
                        invoke});
            return ((AddResult)(results[0]));
        }
        
        public System.IAsyncResult BeginaddNode(AddNodeInvoke invoke, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("addNode", new object[] {
                        invoke}, callback, asyncState);
        }
        
        public AddResult EndaddNode(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((AddResult)(results[0]));
        }
        
        /// <summary>
        /// The request carries a guid at top level and another inside the OXONode, so both fields
        /// are serialized and callers fill in each of them explicitly.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public RallarexStatus setNode(SetNodeInvoke invoke) {
            object[] results = this.Invoke("setNode", new object[] {
                        invoke});
            return ((RallarexStatus)(results[0]));
        }
        
        public System.IAsyncResult BeginsetNode(SetNodeInvoke invoke, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("setNode", new object[] {
                        invoke}, callback, asyncState);
        }
        
        public RallarexStatus EndsetNode(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RallarexStatus)(results[0]));
        }
        
        /// <summary>
        /// Request holds only the session string and a guid string; the reply is a bare
        /// RallarexStatus under a result element.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public RallarexStatus deleteNode(DeleteNodeInvoke invoke) {
            object[] results = this.Invoke("deleteNode", new object[] {
                        invoke});
            return ((RallarexStatus)(results[0]));
        }
        
        public System.IAsyncResult BegindeleteNode(DeleteNodeInvoke invoke, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("deleteNode", new object[] {
                        invoke}, callback, asyncState);
        }
        
        public RallarexStatus EnddeleteNode(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RallarexStatus)(results[0]));
        }
        
        /// <summary>
        /// Looks up a user by loginName within a session and returns the status together with a
        /// full OXOUserState, including nested static and nomadic state.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public GetOXOUserStateResult getOXOUserState(GetOXOUserStateInvoke invoke) {
            object[] results = this.Invoke("getOXOUserState", new object[] {
                        invoke});
            return ((GetOXOUserStateResult)(results[0]));
        }
        
        public System.IAsyncResult BegingetOXOUserState(GetOXOUserStateInvoke invoke, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getOXOUserState", new object[] {
                        invoke}, callback, asyncState);
        }
        
        public GetOXOUserStateResult EndgetOXOUserState(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((GetOXOUserStateResult)(results[0]));
        }
        
        /// <summary>
        /// Sends a complete OXOUserState; because value-type fields such as longs and bools are
        /// always serialized, any field the caller leaves unset goes out as 0 or false.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public RallarexStatus setOXOUserState(SetOXOUserStateInvoke invoke) {
            object[] results = this.Invoke("setOXOUserState", new object[] {
                        invoke});
            return ((RallarexStatus)(results[0]));
        }
        
        public System.IAsyncResult BeginsetOXOUserState(SetOXOUserStateInvoke invoke, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("setOXOUserState", new object[] {
                        invoke}, callback, asyncState);
        }
        
        public RallarexStatus EndsetOXOUserState(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((RallarexStatus)(results[0]));
        }
        
        /// <summary>
        /// Same result type as getNetworkGlobalProperties, but the request identifies the caller by
        /// an app string instead of a session string.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public GetNetworkGlobalPropertiesResult getNetworkGlobalPropertiesFromApp(string app) {
            object[] results = this.Invoke("getNetworkGlobalPropertiesFromApp", new object[] {
                        app});
            return ((GetNetworkGlobalPropertiesResult)(results[0]));
        }
        
        public System.IAsyncResult BegingetNetworkGlobalPropertiesFromApp(string app, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getNetworkGlobalPropertiesFromApp", new object[] {
                        app}, callback, asyncState);
        }
        
        public GetNetworkGlobalPropertiesResult EndgetNetworkGlobalPropertiesFromApp(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((GetNetworkGlobalPropertiesResult)(results[0]));
        }

        /// <summary>
        /// App-identified counterpart of getOXOGlobalProperties, returning the same
        /// OXOGlobalPropertiesResult shape.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public OXOGlobalPropertiesResult getOXOGlobalPropertiesFromApp(string app) {
            object[] results = this.Invoke("getOXOGlobalPropertiesFromApp", new object[] {
                        app});
            return ((OXOGlobalPropertiesResult)(results[0]));
        }
        
        public System.IAsyncResult BegingetOXOGlobalPropertiesFromApp(string app, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getOXOGlobalPropertiesFromApp", new object[] {
                        app}, callback, asyncState);
        }
        
        public OXOGlobalPropertiesResult EndgetOXOGlobalPropertiesFromApp(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((OXOGlobalPropertiesResult)(results[0]));
        }

        /// <summary>
        /// App-identified counterpart of getAPIVersion; like that method it returns a bare string
        /// with no status.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public string getAPIVersionFromApp(string app) {
            object[] results = this.Invoke("getAPIVersionFromApp", new object[] {
                        app});
            return ((string)(results[0]));
        }
        
        public System.IAsyncResult BegingetAPIVersionFromApp(string app, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getAPIVersionFromApp", new object[] {
                        app}, callback, asyncState);
        }
        
        public string EndgetAPIVersionFromApp(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Request type OXOUserFromAppInvoke holds the app string and the loginName of the user
        /// whose profile is read.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public OXOuserProfileResult getOXOUserProfileFromApp(OXOUserFromAppInvoke app) {
            object[] results = this.Invoke("getOXOUserProfileFromApp", new object[] {
                        app});
            return ((OXOuserProfileResult)(results[0]));
        }
        
        public System.IAsyncResult BegingetOXOUserProfileFromApp(OXOUserFromAppInvoke app, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getOXOUserProfileFromApp", new object[] {
                        app}, callback, asyncState);
        }
        
        public OXOuserProfileResult EndgetOXOUserProfileFromApp(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((OXOuserProfileResult)(results[0]));
        }

        /// <summary>
        /// Reuses OXOUserFromAppInvoke, so the same request object can drive both the profile and
        /// the state lookups for one user.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public GetOXOUserStateResult getOXOUserStateFromApp(OXOUserFromAppInvoke app) {
            object[] results = this.Invoke("getOXOUserStateFromApp", new object[] {
                        app});
            return ((GetOXOUserStateResult)(results[0]));
        }
        
        public System.IAsyncResult BegingetOXOUserStateFromApp(OXOUserFromAppInvoke app, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("getOXOUserStateFromApp", new object[] {
                        app}, callback, asyncState);
        }
        
        public GetOXOUserStateResult EndgetOXOUserStateFromApp(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((GetOXOUserStateResult)(results[0]));
        }

        /// <summary>
        /// Synchronous only, with no Begin/End pair; the sessionId in the returned OXOLoginResult
        /// is the string the session-based calls expect as their first argument.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("result")]
        public OXOLoginResult login(string loginName, string password) {
            // loginName and password travel as two positional RPC parameters in the request body.
            object[] results = this.Invoke("login", new object[] {
                        loginName,
                        password});
            return ((OXOLoginResult)(results[0]));
        }
        
        /// <summary>
        /// Synchronous only; the session string, login name and both passwords are sent
        /// positionally in that order, and the reply is read from a status element.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        [return: System.Xml.Serialization.SoapElementAttribute("status")]
        public RallarexStatus changePassword(string sessionId, string loginName, string oldPassword, string newPassword) {
            object[] results = this.Invoke("changePassword", new object[] {
                        sessionId,
                        loginName,
                        oldPassword,
                        newPassword});
            return ((RallarexStatus)(results[0]));
        }
        
        /// <summary>
        /// Returns nothing, so Invoke's result array is discarded and only a fault or transport
        /// exception signals failure.
        /// </summary>
        [System.Web.Services.Protocols.SoapRpcMethodAttribute("privateOxo", RequestNamespace="http://xmlapi.alcatel.com/oxo", ResponseNamespace="http://xmlapi.alcatel.com/oxo")]
        public void dummyOperation(dummy result) {
            this.Invoke("dummyOperation", new object[] {
                        result});
        }
        
        public System.IAsyncResult BegindummyOperation(dummy result, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("dummyOperation", new object[] {
                        result}, callback, asyncState);
        }
        
        /// <summary>
        /// Completes the asynchronous dummy call; it still blocks and rethrows errors even though
        /// there is no value to return.
        /// </summary>
        public void EnddummyOperation(System.IAsyncResult asyncResult) {
            this.EndInvoke(asyncResult);
        }
    }
    
    /// <summary>
    /// Status and payload arrive together in one response, so code reading oxoGlobalProperties
    /// should check status as well.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("OXOGlobalPropertiesResult", "xmlapi.alcatel.com/oxo/types")]
    public class OXOGlobalPropertiesResult {
        
        public RallarexStatus status;
        
        public OXOGlobalProperties oxoGlobalProperties;
    }
    
    /// <summary>
    /// Pairs the login outcome with the session string to pass to later calls.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("OXOLoginResult", "xmlapi.alcatel.com/oxo/types")]
    public class OXOLoginResult {
        
        public RallarexStatus status;
        
        public string sessionId;
    }
    
    /// <summary>
    /// Status shape used by most operations: a numeric code and a text label; code is an int and is
    /// always serialized, defaulting to 0 when absent.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("RallarexStatus", "xmlapi.alcatel.com/oxo/types")]
    public class RallarexStatus {
        
        public int code;
        
        public string label;
    }
    
    /// <summary>
    /// Carries one SiteTypeFlags field and one TopologyType field; those two types appear nowhere
    /// else in this document, and dummyOperation is the only method that sends this class.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("dummy", "xmlapi.alcatel.com/oxo/types")]
    public class dummy {
        
        public SiteTypeFlags dummy1;
        
        public TopologyType dummy2;
    }
    
    /// <summary>
    /// Request that names the calling app and a user's loginName for the FromApp user lookups.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("OXOUserFromAppInvoke", "xmlapi.alcatel.com/oxo/types")]
    public class OXOUserFromAppInvoke {
        
        public string app;
        
        public string loginName;
    }
    
    /// <summary>
    /// Request that targets one user by loginName within a session and carries the full replacement
    /// OXOUserState.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("SetOXOUserStateInvoke", "xmlapi.alcatel.com/oxo/types")]
    public class SetOXOUserStateInvoke {
        
        public string sessionId;
        
        public string loginName;
        
        public OXOUserState oxoUserState;
    }
    
    /// <summary>
    /// Full per-user state shared by get and set calls; string fields may be null, while every long
    /// field is always present in the XML.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("OXOUserState", "xmlapi.alcatel.com/oxo/types")]
    public class OXOUserState {
        
        public string name;
        
        public string name2;
        
        public string firstName;
        
        public string firstName2;
        
        public string loginName;
        
        public string mainNumber;
        
        /// <summary>
        /// Several status-like values here are held as longs, not enums, so their meanings are not
        /// checked by the serializer.
        /// </summary>
        public long pwdStatus;
        
        public long pimphony_state;
        
        public long pimphony_runningProfil;
        
        public long onlineUpdate_toBeUpdated;
        
        public string pimphony_installedVersion;
        
        public string pimphony_currentVersion;
        
        public string setLanguage;
        
        public long barring;
        
        /// <summary>
        /// Nested objects serialize as their own encoded elements; a null here is sent as a nil
        /// reference rather than as an empty object.
        /// </summary>
        public RallarexStaticState staticState;
        
        public NomadicState nomadicState;
        
        public string extension1;
        
        public string extension2;
        
        public string extension3;
    }
    
    /// <summary>
    /// Bools in this class always serialize, so an unset campOnActivated or locked goes out as
    /// false, not as an absent value.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("RallarexStaticState", "xmlapi.alcatel.com/oxo/types")]
    public class RallarexStaticState {
        
        public bool campOnActivated;
        
        public bool doNotDisturbActivated;
        
        public RallarexForwardState forwardState;
        
        public bool locked;
        
        public RallarexOverflowType overflowType;
        
        public string associate;
    }
    
    /// <summary>
    /// Forwarding details; type and targetType are typed values from the RallarexForwardType and
    /// RallarexForwardTargetType types, while targetNumber, firstName and name are free strings.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("RallarexForwardState", "xmlapi.alcatel.com/oxo/types")]
    public class RallarexForwardState {
        
        public RallarexForwardType type;
        
        public string targetNumber;
        
        /// <summary>
        /// An int, so an unset duration is sent as 0.
        /// </summary>
        public int duration;
        
        public string firstName;
        
        public string name;
        
        public RallarexForwardTargetType targetType;
    }
    
    /// <summary>
    /// Pairs a NomadicMode value with a homeNumber string.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("NomadicState", "xmlapi.alcatel.com/oxo/types")]
    public class NomadicState {
        
        public NomadicMode nomadicMode;
        
        public string homeNumber;
    }
    
    /// <summary>
    /// Status plus user state, returned by both getOXOUserState and getOXOUserStateFromApp.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("GetOXOUserStateResult", "xmlapi.alcatel.com/oxo/types")]
    public class GetOXOUserStateResult {
        
        public RallarexStatus status;
        
        public OXOUserState oxoUserState;
    }
    
    /// <summary>
    /// Session-based lookup key for one user by loginName.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("GetOXOUserStateInvoke", "xmlapi.alcatel.com/oxo/types")]
    public class GetOXOUserStateInvoke {
        
        public string sessionId;
        
        public string loginName;
    }
    
    /// <summary>
    /// Identifies the node to remove by its guid string within a session.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("DeleteNodeInvoke", "xmlapi.alcatel.com/oxo/types")]
    public class DeleteNodeInvoke {
        
        public string sessionId;
        
        public string guid;
    }
    
    /// <summary>
    /// Session, target guid and replacement OXONode for setNode.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("SetNodeInvoke", "xmlapi.alcatel.com/oxo/types")]
    public class SetNodeInvoke {
        
        public string sessionId;
        
        public string guid;
        
        public OXONode node;
    }
    
    /// <summary>
    /// Node record used in add, set and list operations; ports, siteType, localPbkState and v24port
    /// are longs that always serialize, so an unset one is sent as 0.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("OXONode", "xmlapi.alcatel.com/oxo/types")]
    public class OXONode {
        
        public string guid;
        
        public string name;
        
        public string ipAddress;
        
        public long httpPort;
        
        public long httpsPort;
        
        public long siteType;
        
        /// <summary>
        /// DateTime cannot be null, so every node sent carries a lastSyncDate, defaulting to
        /// DateTime.MinValue when it is not assigned.
        /// </summary>
        public System.DateTime lastSyncDate;
        
        public string syncInfo;
        
        public long localPbkState;
        
        public string modemNumber;
        
        public long v24port;
        
        public string api_version;
    }
    
    /// <summary>
    /// Result of addNode, with the guid string returned beside the status.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("AddResult", "xmlapi.alcatel.com/oxo/types")]
    public class AddResult {
        
        public RallarexStatus status;
        
        public string guid;
    }
    
    /// <summary>
    /// Session string plus the OXONode to create.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("AddNodeInvoke", "xmlapi.alcatel.com/oxo/types")]
    public class AddNodeInvoke {
        
        public string sessionId;
        
        public OXONode oxoNode;
    }
    
    /// <summary>
    /// Result of setNetworkGlobalProperties, holding the Status type rather than RallarexStatus.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("SetNetworkGlobalPropertiesResult", "xmlapi.alcatel.com/oxo/types")]
    public class SetNetworkGlobalPropertiesResult {
        
        public Status status;
    }
    
    /// <summary>
    /// Same two fields as RallarexStatus but registered under its own SoapType name, so values of
    /// one type cannot be assigned to the other.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("Status", "xmlapi.alcatel.com/oxo/types")]
    public class Status {
        
        public int code;
        
        public string label;
    }
    
    /// <summary>
    /// Session string plus the full NetworkGlobalProperties to write.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("SetNetworkGlobalPropertiesInvoke", "xmlapi.alcatel.com/oxo/types")]
    public class SetNetworkGlobalPropertiesInvoke {
        
        public string sessionId;
        
        public NetworkGlobalProperties networkGlobalProperties;
    }
    
    /// <summary>
    /// Network-wide settings: topology is a long, and the node list is a SOAP-encoded array of
    /// OXONode.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("NetworkGlobalProperties", "xmlapi.alcatel.com/oxo/types")]
    public class NetworkGlobalProperties {
        
        public long topology;
        
        public string api_version;
        
        /// <summary>
        /// Sent and received as an encoded array; a null reference is serialized as nil rather than
        /// as an empty array, so callers that want to send no nodes should decide which of the two
        /// they mean.
        /// </summary>
        public OXONode[] oxoNodes;
    }
    
    /// <summary>
    /// Status plus network settings, returned by both getNetworkGlobalProperties and
    /// getNetworkGlobalPropertiesFromApp.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("GetNetworkGlobalPropertiesResult", "xmlapi.alcatel.com/oxo/types")]
    public class GetNetworkGlobalPropertiesResult {
        
        public RallarexStatus status;
        
        public NetworkGlobalProperties networkGlobalProperties;
    }
}
