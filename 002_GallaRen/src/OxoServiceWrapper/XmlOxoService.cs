/*
 * Exposes the XML OXO web service operations through one class whose SOAP client is chosen by the
 * factory's API version. The constructor asks OxoServiceFactory for a client by the simple name of
 * the XmlOxoService type, so which generated proxy runs depends on the namespace the factory maps
 * that version to. Each public method calls a remote operation on m_inner through reflection,
 * passing either plain values or the m_inner of an Invoke parameter object. Apart from the two API
 * version queries, which return a string, each method wraps the raw returned object in a result
 * type, and most result types are also given the version. Proxy, timeout and URL settings come
 * from the ServiceWrapper base.
 */
using System;
using System.Reflection;

namespace GallaRen.OxoServiceWrapper
{
    ///<summary>This class implements a wrapper around the services provided by the oxoservice's XmlOxoService
    ///class methods
    ///</summary>
    ///<seealso cref="OxoService.XmlOxoService">XmlOxoService</seealso>
    public class XmlOxoService : Service.ServiceWrapper
    {
        /// <summary>
        /// Narrows the base class's stored version to the OXO enum; the value was copied when the
        /// constructor ran, so later changes to the factory's version do not reach this instance.
        /// </summary>
        protected OxoServiceVersion version
        {
            get
            {
                return (OxoServiceVersion)m_version;
            }
        }

        /// <summary>
        /// The factory must already hold the wanted version, because that one value is both copied
        /// into the base and used to pick the namespace the SOAP client type is created from.
        /// </summary>
        public XmlOxoService(OxoServiceFactory factory)
            : base(factory.version)
        {
            // Only the simple type name is taken; the factory prefixes the namespace for the
            // current version, so a class of this same name must exist in every mapped namespace.
            string typeName = typeof(OxoService.XmlOxoService).Name;
            // The created object is cast to SoapHttpClientProtocol, so the type found must derive
            // from it or an InvalidCastException is thrown here.
            m_inner = (System.Web.Services.Protocols.SoapHttpClientProtocol)factory.CreateInstance(typeName);
        }

        public RallarexStatus setOXOGlobalProperties(OXOGlobalPropertiesInvoke invoke)
        {
            // InvokeMember finds the operation by name at run time, so one wrapper serves every
            // proxy version; a missing method shows up only when called, as
            // MissingMethodException, and an exception thrown inside the remote call arrives
            // wrapped in TargetInvocationException.
            return new RallarexStatus(
                m_inner.GetType().InvokeMember(
                    "setOXOGlobalProperties",
                    BindingFlags.InvokeMethod,
                    null,
                    m_inner,
                    new object[] { invoke.m_inner }));
        }

        /// <summary>
        /// Result types built with the version can read the raw object according to the proxy
        /// generation; those built without it, such as RallarexStatus, receive only the raw object.
        /// </summary>
        public OXOGlobalPropertiesResult getOXOGlobalProperties(String sessionId)
        {
            return new OXOGlobalPropertiesResult(
                m_inner.GetType().InvokeMember(
                    "getOXOGlobalProperties",
                    BindingFlags.InvokeMethod,
                    null,
                    m_inner,
                    new object[] { sessionId }), version);
        }

        public OXOGlobalPropertiesResult getOXOGlobalPropertiesFromApp(String app)
        {
            return new OXOGlobalPropertiesResult(
                m_inner.GetType().InvokeMember(
                    "getOXOGlobalPropertiesFromApp",
                    BindingFlags.InvokeMethod,
                    null,
                    m_inner,
                    new object[] { app }), version);
        }

        public AdminStatus setOXOUserProfile(setOXOUserProfileInvoke invoke)
        {
            return new AdminStatus(
                m_inner.GetType().InvokeMember(
                    "setOXOUserProfile",
                    BindingFlags.InvokeMethod,
                    null,
                    m_inner,
                    new object[] { invoke.m_inner }));
        }

        /// <summary>
        /// The remote getOXOTime takes a different argument type per version: VERSION_1 receives
        /// the caller's string unchanged, and any other version receives a DateTime.
        /// </summary>
        public OXOTimeResult getOXOTime(String remoteTime)
        {
            object parameter = null;
            if (version == OxoServiceVersion.VERSION_1)
            {
                parameter = remoteTime;
            }
            else
            {
                try
                {
                    // Parsing follows the current culture, so the same text can yield different
                    // dates on machines with different culture settings.
                    parameter = DateTime.Parse(remoteTime);
                }
                catch (FormatException)
                {
                    // Unparseable text does not fail the call; the local current time is sent
                    // instead, and nothing in the result shows that the input was ignored.
                    parameter = DateTime.Now;
                }
            }
            // parameter already has the type the active version expects, so this single
            // InvokeMember call serves both branches.
            return new OXOTimeResult(
                m_inner.GetType().InvokeMember(
                    "getOXOTime",
                    BindingFlags.InvokeMethod,
                    null,
                    m_inner,
                    new object[] { parameter }), version);
        }

        public OXOuserProfileResult getOXOUserProfile(getOXOuserProfileInvoke invoke)
        {
            return new OXOuserProfileResult(
                m_inner.GetType().InvokeMember(
                    "getOXOUserProfile",
                    BindingFlags.InvokeMethod,
                    null,
                    m_inner,
                    new object[] { invoke.m_inner }), version);
        }

        public OXOuserProfileResult getOXOUserProfileFromApp(OXOUserFromAppInvoke invoke)
        {
            return new OXOuserProfileResult(
                m_inner.GetType().InvokeMember(
                    "getOXOUserProfileFromApp",
                    BindingFlags.InvokeMethod,
                    null,
                    m_inner,
                    new object[] { invoke.m_inner }), version);
        }

        /// <summary>
        /// The wrapper name differs from the remote operation: GetOXOAppLicense calls GetLicense,
        /// and FreeOxoAppLicense and GetOxoAppLicenseInfo likewise call FreeLicense and
        /// GetLicenseInfo.
        /// </summary>
        public RallarexGetLicenseResult GetOXOAppLicense(String sessionId)
        {
            return new RallarexGetLicenseResult(
                m_inner.GetType().InvokeMember(
                    "GetLicense",
                    BindingFlags.InvokeMethod,
                    null,
                    m_inner,
                    new object[] { sessionId }));
        }

        public RallarexStatus FreeOxoAppLicense(String sessionId)
        {
            return new RallarexStatus(
                m_inner.GetType().InvokeMember(
                    "FreeLicense",
                    BindingFlags.InvokeMethod,
                    null,
                    m_inner,
                    new object[] { sessionId }));
        }

        /// <summary>
        /// The arguments go in the order sessionId, licType, licId, which must match the remote
        /// parameter order because reflection binds them by position.
        /// </summary>
        public RallarexLicenseAppInfo GetOxoAppLicenseInfo(String sessionId, UInt16 licType, UInt16 licId)
        {
            return new RallarexLicenseAppInfo(
                m_inner.GetType().InvokeMember(
                    "GetLicenseInfo",
                    BindingFlags.InvokeMethod,
                    null,
                    m_inner,
                    new object[] { sessionId, licType, licId }));
        }

        #region Host node management
        public GetNetworkGlobalPropertiesResult getNetworkGlobalProperties(String sessionId)
        {
            return new GetNetworkGlobalPropertiesResult(
                m_inner.GetType().InvokeMember(
                    "getNetworkGlobalProperties",
                    BindingFlags.InvokeMethod,
                    null,
                    m_inner,
                    new object[] { sessionId }), version);
        }

        public SetNetworkGlobalPropertiesResult setNetworkGlobalProperties(SetNetworkGlobalPropertiesInvoke invoke)
        {
            return new SetNetworkGlobalPropertiesResult(
                m_inner.GetType().InvokeMember(
                    "setNetworkGlobalProperties",
                    BindingFlags.InvokeMethod,
                    null,
                    m_inner,
                    new object[] { invoke.m_inner }));
        }

        public String getAPIVersion(String sessionId)
        {
            String result = null;
            // An older service is recognised by the exception its call raises and reported as
            // version "1.0" rather than as an error.
            try
            {
                result = (String)m_inner.GetType().InvokeMember(
                    "getAPIVersion",
                    BindingFlags.InvokeMethod,
                    null,
                    m_inner,
                    new object[] { sessionId });
            }
            catch (TargetInvocationException e)
            {
                // The remote call's own exception is in InnerException; only an exact
                // InvalidOperationException counts as an old service, while a subclass of it or
                // any other type is rethrown with its original stack.
                if (e.InnerException.GetType() != typeof(InvalidOperationException))
                {
                    RallarexTrace.Trace("Caught unexpected exception type, rethrowing");
                    throw;
                }
                // no 'api_version' property, use version 1
                result = "1.0";
            }
            // The result is either the service's string or "1.0", so callers can parse a version
            // text in both cases.
            return result;
        }

        /// <summary>
        /// Same fallback as getAPIVersion, but the query is keyed by application identifier instead
        /// of session.
        /// </summary>
        public String getAPIVersionFromApp(String app)
        {
            String result = null;
            try
            {
                result = (String)m_inner.GetType().InvokeMember(
                    "getAPIVersionFromApp",
                    BindingFlags.InvokeMethod,
                    null,
                    m_inner,
                    new object[] { app });
            }
            catch (TargetInvocationException e)
            {
                if (e.InnerException.GetType() != typeof(InvalidOperationException))
                {
                    RallarexTrace.Trace("Caught unexpected exception type, rethrowing");
                    throw;
                }
                // no 'api_version' property, use version 1
                result = "1.0";
            }
            return result;
        }

        /// <summary>
        /// Invokes the 'getNetworkGlobalPropertiesFromApp' method
        /// </summary>
        /// <param name="app">the application identifier passed to the 'getNetworkGlobalPropertiesFromApp' method</param>
        /// <returns>an instance of the GetNetworkGlobalPropertiesResult class holding the result of the 'getNetworkGlobalPropertiesFromApp' method</returns>
        public GetNetworkGlobalPropertiesResult getNetworkGlobalPropertiesFromApp(String app)
        {
            return new GetNetworkGlobalPropertiesResult(
                 m_inner.GetType().InvokeMember(
                     "getNetworkGlobalPropertiesFromApp",
                     BindingFlags.InvokeMethod,
                     null,
                     m_inner,
                     new object[] { app }), version);
        }
        #endregion

        #region User API
        /// <summary>
        /// Invokes the 'getOXOUserState' method
        /// </summary>
        /// <param name="invoke">an instance of the GetOXOUserStateInvoke class holding parameters for the 'getOXOUserState' method</param>
        /// <returns>an instance of the GetOXOUserStateResult class holding the result of the 'getOXOUserState' method</returns>
        public GetOXOUserStateResult getOXOUserState(GetOXOUserStateInvoke invoke)
        {
            return new GetOXOUserStateResult(
                 m_inner.GetType().InvokeMember(
                     "getOXOUserState",
                     BindingFlags.InvokeMethod,
                     null,
                     m_inner,
                     new object[] { invoke.m_inner }), version);
        }
        /// <summary>
        /// Invokes the 'getOXOUserStateFromApp' method
        /// </summary>
        /// <param name="invoke">an instance of the OXOUserFromAppInvoke class holding parameters for the 'getOXOUserStateFromApp' method</param>
        /// <returns>an instance of the GetOXOUserStateResult class holding the result of the 'getOXOUserStateFromApp' method</returns>
        public GetOXOUserStateResult getOXOUserStateFromApp(OXOUserFromAppInvoke invoke)
        {
            return new GetOXOUserStateResult(
                 m_inner.GetType().InvokeMember(
                     "getOXOUserStateFromApp",
                     BindingFlags.InvokeMethod,
                     null,
                     m_inner,
                     new object[] { invoke.m_inner }), version);
        }
        /// <summary>
        /// Invokes the 'setOXOUserState' method
        /// </summary>
        /// <param name="invoke">an instance of the SetOXOUserStateInvoke class holding parameters for the 'setOXOUserState' method</param>
        /// <returns>an instance of the RallarexStatus class holding the result of the 'setOXOUserState' method</returns>
        public RallarexStatus setOXOUserState(SetOXOUserStateInvoke invoke)
        {
            return new RallarexStatus(
                 m_inner.GetType().InvokeMember(
                     "setOXOUserState",
                     BindingFlags.InvokeMethod,
                     null,
                     m_inner,
                     new object[] { invoke.m_inner }));
        }
        #endregion

        #region Login
        /// <summary>
        /// login takes no session identifier and no Invoke object; name and password are passed as
        /// plain strings in that order.
        /// </summary>
        public OXOLoginResult login(String loginName, String password)
        {
            return new OXOLoginResult(
                 m_inner.GetType().InvokeMember(
                     "login",
                     BindingFlags.InvokeMethod,
                     null,
                     m_inner,
                     new object[] { loginName, password }), version);
        }

        /// <summary>
        /// The four strings must stay in this order, since reflection binds them positionally to
        /// the remote changePassword parameters.
        /// </summary>
        public RallarexStatus changePassword(String sessionId, String loginName, String oldPassword, String newPassword)
        {
            return new RallarexStatus(
                 m_inner.GetType().InvokeMember(
                     "changePassword",
                     BindingFlags.InvokeMethod,
                     null,
                     m_inner,
                     new object[] { sessionId, loginName, oldPassword, newPassword }));
        }
        #endregion

        #region time management

        /// <summary>
        /// Invokes the 'setOXOTime' method
        /// </summary>
        /// <param name="invoke">an instance of the 'setOXOTimeInvoke' class holding parameters for the 'setOXOTime' method</param>
        /// <returns>an instance of the 'RallarexStatus' class holding the result of the 'setOXOTime' method</returns>
        public RallarexStatus setOXOTime(setOXOTimeInvoke invoke)
        {
            return new RallarexStatus(
                 m_inner.GetType().InvokeMember(
                     "setOXOTime",
                     BindingFlags.InvokeMethod,
                     null,
                     m_inner,
                     new object[] { invoke.m_inner }));
        }
        #endregion
    }
}
