/*
 * Wraps the version-specific request and response objects of the PBX web service, so callers use
 * one set of types whatever API version is configured. Request wrappers derived from OxoInvoke
 * create their inner object through the factory by simple type name, and their write-only
 * properties set its fields by reflection. Wrappers derived from OxoStructure either create an
 * inner object the same way or wrap one the service returned, and they read and write fields
 * through the inherited accessor. Nested values are wrapped again, with the same version, on every
 * property read. Setters unwrap a wrapper to its inner object before storing it.
 */
using System;

namespace GallaRen.OxoServiceWrapper
{
    /// <summary>
    /// Wrappers around the oxoservice data structures that OxoServiceFactory and XmlOxoService
    /// create and return, written like OXONode and getOXOuserProfileInvoke: each holds the inner
    /// object of the configured API version and reaches its fields by name.
    /// </summary>
    public class OxoInvoke
    {
        /// <summary>
        /// Passed as is to the service methods; the property setters below fill its fields.
        /// </summary>
        public object m_inner;

        protected OxoInvoke(OxoServiceFactory factory, string typeName)
        {
            // Callers pass typeof(...).Name, so only the simple type name reaches the factory.
            m_inner = factory.CreateInstance(typeName);
        }

        protected void setField(string fieldName, object _value)
        {
            // The field must exist on the inner type; otherwise GetField returns null and the call
            // fails with a NullReferenceException, not FieldNotPresentException.
            m_inner.GetType().GetField(fieldName).SetValue(m_inner, _value);
        }
    }

    /// <summary>A structure made by the factory for the configured version, or handed in.</summary>
    public class OxoStructure : OxoFieldAccessor
    {
        /// <summary>
        /// Creates a fresh inner object and takes the factory's version.
        /// </summary>
        protected OxoStructure(OxoServiceFactory factory, string typeName)
            : base(factory.version)
        {
            m_inner = factory.CreateInstance(typeName);
        }

        /// <summary>
        /// Wraps an object the service returned. version should be the one that produced it, since
        /// setFieldValue checks it before omitting a field.
        /// </summary>
        public OxoStructure(object inner, OxoServiceVersion version)
            : base(version)
        {
            m_inner = inner;
        }
    }

    public class OxoResult : OxoStructure
    {
        private const string STATUS = "status";

        public OxoResult(object inner, OxoServiceVersion version)
            : base(inner, version)
        {
        }

        /// <summary>
        /// Builds a new RallarexStatus over the inner status field on each read;
        /// CaocCentralServices uses its code as the call's result.
        /// </summary>
        public RallarexStatus status
        {
            get
            {
                return new RallarexStatus(getFieldValue(STATUS));
            }
        }
    }

    public class OXOGlobalPropertiesInvoke : OxoInvoke
    {
        public OXOGlobalPropertiesInvoke(OxoServiceFactory factory)
            : base(factory, typeof(OxoService.OXOGlobalPropertiesInvoke).Name)
        {
        }

        public String sessionId { set { setField("sessionId", value); } }

        /// <summary>
        /// Stores the wrapper's inner object, not the wrapper, so the request holds the
        /// version-specific type.
        /// </summary>
        public OXOGlobalProperties oxoGlobalProperties { set { setField("oxoGlobalProperties", value.m_inner); } }
    }

    public class OXOGlobalPropertiesResult : OxoResult
    {
        public OXOGlobalPropertiesResult(object inner, OxoServiceVersion version)
            : base(inner, version)
        {
        }

        public OXOGlobalProperties oxoGlobalProperties
        {
            // Each read gives a new wrapper over the same inner object, so changes made through
            // one are visible through the next.
            get { return new OXOGlobalProperties(getFieldValue("oxoGlobalProperties"), version); }
        }
    }

    public class OXOGlobalProperties : OxoStructure
    {
        /// <summary>
        /// Field names of the inner structure; CaocCentralServices maps its own global property
        /// names onto these.
        /// </summary>
        public const string OXO_RELEASE = "oxo_release";
        public const string OXO_CPUID = "oxo_cpuid";
        public const string ONLINEUPDATE_URL = "onlineUpdate_url";
        public const string DEFAULT_ONLINEUPDATE_ENABLED = "defaultOnlineUpdate_enabled";
        public const string DEFAULT_ONLINEUPDATE_CHECK = "defaultOnlineUpdate_check";
        public const string DEFAULT_ONLINEUPDATE_AUTO = "defaultOnlineUpdate_auto";
        public const string DEFAULT_VMAIL_NOTIFICATION_OPTIONS = "defaultVmailNotificationOptions";
        public const string OXO_CUSTOMER_ID_NAME = "oxo_customerIDName";
        public const string OXO_CUSTOMER_ID_ADDRESS = "oxo_customerIDAddress";
        public const string OXO_CUSTOMER_ID_PERSON = "oxo_customerIDPerson";
        public const string OXO_CUSTOMER_PHONE = "oxo_customerPhone";
        public const string OXO_CUSTOMER_FAX = "oxo_customerFax";
        public const string VOIP_BOARD_ADDRESS = "voIpBoardAddress";
        private const string SHORT_OXO_USER = "shortOXOUser";

        public OXOGlobalProperties(OxoServiceFactory factory)
            : base(factory, typeof(OxoService.OXOGlobalProperties).Name)
        {
        }

        public OXOGlobalProperties(object inner, OxoServiceVersion version)
            : base(inner, version)
        {
        }

        /// <summary>The PBX's users; the API version 1 structure has none.</summary>
        public ShortOXOUser[] getShortOXOUsers()
        {
            // The field is checked first because getFieldValue throws FieldNotPresentException
            // when it is missing. A missing field or a null array gives an empty array, never
            // null.
            Array users = m_inner.GetType().GetField(SHORT_OXO_USER) == null ? null : (Array)getFieldValue(SHORT_OXO_USER);
            ShortOXOUser[] result = new ShortOXOUser[users == null ? 0 : users.Length];
            for (int i = 0; i < result.Length; i++)
            {
                // Each element is wrapped with this structure's version.
                result[i] = new ShortOXOUser(users.GetValue(i), version);
            }
            return result;
        }
    }

    public class ShortOXOUser : OxoStructure
    {
        /// <summary>
        /// The field names that ReadUserAt reads.
        /// </summary>
        public const string NAME = "name";
        public const string FIRST_NAME = "firstName";
        public const string MAIN_NUMBER = "mainNumber";

        public ShortOXOUser(object inner, OxoServiceVersion version)
            : base(inner, version)
        {
        }
    }

    public class OXOuserProfileResult : OxoResult
    {
        public OXOuserProfileResult(object inner, OxoServiceVersion version)
            : base(inner, version)
        {
        }

        public OXOuserProfile oxoUserProfile
        {
            get { return new OXOuserProfile(getFieldValue("oxoUserProfile"), version); }
        }
    }

    public class OXOuserProfile : OxoStructure
    {
        /// <summary>
        /// CSUserData republishes these names, and the user property methods use them unchanged.
        /// vmailNotificationOptions is the one field read as a flag number.
        /// </summary>
        public const string NAME = "name";
        public const string FIRST_NAME = "firstName";
        public const string MAIN_NUMBER = "mainNumber";
        public const string SET_TYPE = "setType";
        public const string EMAIL_ADDRESS = "emailAddress";
        public const string EMAIL_NOTIFICATION_ADDRESS = "emailNotificationAddress";
        public const string VMAIL_NOTIFICATION_OPTIONS = "vmailNotificationOptions";
        public const string PIMPHONY_TYPE = "pimphony_type";
        public const string PIMPHONY_PROFIL = "pimphony_profil";
        public const string PIMPHONY_TOPOLOGY = "pimphony_topology";
        public const string PIMPHONY_MAC_ADDRESS = "pimphony_macAddress";
        public const string ONLINEUPDATE_ENABLED = "onlineUpdate_enabled";
        public const string ONLINEUPDATE_BY_USER = "onlineUpdate_byUser";
        public const string ONLINEUPDATE_CHECK = "onlineUpdate_check";
        public const string ONLINEUPDATE_AUTO = "onlineUpdate_auto";
        public const string ONLINEUPDATE_TO_BE_UPDATED = "onlineUpdate_toBeUpdated";
        public const string PIMPHONY_INSTALLED_VERSION = "pimphony_installedVersion";
        public const string PIMPHONY_CURRENT_VERSION = "pimphony_currentVersion";
        public const string PIMPHONY_STATE = "pimphony_state";
        public const string USER_STATE = "user_state";
        public const string RIGHTS = "rights";

        public OXOuserProfile(OxoServiceFactory factory)
            : base(factory, typeof(OxoService.OXOuserProfile).Name)
        {
        }

        public OXOuserProfile(object inner, OxoServiceVersion version)
            : base(inner, version)
        {
        }
    }

    public class setOXOUserProfileInvoke : OxoInvoke
    {
        public setOXOUserProfileInvoke(OxoServiceFactory factory)
            : base(factory, typeof(OxoService.setOXOUserProfileInvoke).Name)
        {
        }

        public String sessionId { set { setField("sessionId", value); } }

        public String loginName { set { setField("loginName", value); } }

        /// <summary>
        /// Unwraps the profile so that the request carries the version-specific inner object;
        /// CommitUserProperties relies on this.
        /// </summary>
        public OXOuserProfile oxoUserProfile { set { setField("oxoUserProfile", value.m_inner); } }
    }

    /// <summary>
    /// ReadField compares against this type's simple name to spot the voicemail options in a
    /// profile.
    /// </summary>
    public class NotifyVoiceMailOptions : OxoStructure
    {
        public NotifyVoiceMailOptions(OxoServiceFactory factory)
            : base(factory, typeof(OxoService.NotifyVoiceMailOptions).Name)
        {
        }
    }

    public class NotifyCallLogOptions : OxoStructure
    {
        public NotifyCallLogOptions(OxoServiceFactory factory)
            : base(factory, typeof(OxoService.NotifyCallLogOptions).Name)
        {
        }
    }

    public class GetOXOUserStateInvoke : OxoInvoke
    {
        public GetOXOUserStateInvoke(OxoServiceFactory factory)
            : base(factory, typeof(OxoService.GetOXOUserStateInvoke).Name)
        {
        }

        public String sessionId { set { setField("sessionId", value); } }

        public String loginName { set { setField("loginName", value); } }
    }

    public class GetOXOUserStateResult : OxoResult
    {
        public GetOXOUserStateResult(object inner, OxoServiceVersion version)
            : base(inner, version)
        {
        }

        public OXOUserState oxoUserState
        {
            get { return new OXOUserState(getFieldValue("oxoUserState"), version); }
        }
    }

    public class SetOXOUserStateInvoke : OxoInvoke
    {
        public SetOXOUserStateInvoke(OxoServiceFactory factory)
            : base(factory, typeof(OxoService.SetOXOUserStateInvoke).Name)
        {
        }

        public String sessionId { set { setField("sessionId", value); } }

        public String loginName { set { setField("loginName", value); } }

        public OXOUserState oxoUserState { set { setField("oxoUserState", value.m_inner); } }
    }

    public class OXOUserState : OxoStructure
    {
        public const string MAIN_NUMBER = "mainNumber";
        private const string STATIC_STATE = "staticState";
        private const string NOMADIC_STATE = "nomadicState";

        public OXOUserState(OxoServiceFactory factory)
            : base(factory, typeof(OxoService.OXOUserState).Name)
        {
        }

        public OXOUserState(object inner, OxoServiceVersion version)
            : base(inner, version)
        {
        }

        /// <summary>
        /// Each read wraps the current inner value anew. The setter stores the given wrapper's
        /// inner object through setFieldValue with omitIfPossible false, so it is never omitted.
        /// </summary>
        public RallarexStaticState staticState
        {
            get { return new RallarexStaticState(getFieldValue(STATIC_STATE), version); }
            set { setFieldValue(STATIC_STATE, value.m_inner); }
        }

        public NomadicState nomadicState
        {
            get { return new NomadicState(getFieldValue(NOMADIC_STATE), version); }
            set { setFieldValue(NOMADIC_STATE, value.m_inner); }
        }
    }

    public class RallarexStaticState : OxoStructure
    {
        public const string DO_NOT_DISTURB_ACTIVATED = "doNotDisturbActivated";
        private const string FORWARD_STATE = "forwardState";

        public RallarexStaticState(OxoServiceFactory factory)
            : base(factory, typeof(OxoService.RallarexStaticState).Name)
        {
        }

        public RallarexStaticState(object inner, OxoServiceVersion version)
            : base(inner, version)
        {
        }

        /// <summary>
        /// Same pattern as the state properties: a new wrapper on read, the inner object on write.
        /// </summary>
        public RallarexForwardState forwardState
        {
            get { return new RallarexForwardState(getFieldValue(FORWARD_STATE), version); }
            set { setFieldValue(FORWARD_STATE, value.m_inner); }
        }
    }

    public class RallarexForwardState : OxoStructure
    {
        public RallarexForwardState(OxoServiceFactory factory)
            : base(factory, typeof(OxoService.RallarexForwardState).Name)
        {
        }

        public RallarexForwardState(object inner, OxoServiceVersion version)
            : base(inner, version)
        {
        }
    }

    public class NomadicState : OxoStructure
    {
        public NomadicState(OxoServiceFactory factory)
            : base(factory, typeof(OxoService.NomadicState).Name)
        {
        }

        public NomadicState(object inner, OxoServiceVersion version)
            : base(inner, version)
        {
        }
    }

    public class setOXOTimeInvoke : OxoInvoke
    {
        public setOXOTimeInvoke(OxoServiceFactory factory)
            : base(factory, typeof(OxoService.setOXOTimeInvoke).Name)
        {
        }

        public String sessionId { set { setField("sessionId", value); } }

        /// <summary>
        /// The DateTime is boxed into the field as given.
        /// </summary>
        public DateTime OXOTime { set { setField("OXOTime", value); } }
    }

    public class OXOTimeResult : OxoResult
    {
        public OXOTimeResult(object inner, OxoServiceVersion version)
            : base(inner, version)
        {
        }

        public DateTime OXOTime
        {
            // The field must hold a DateTime, or the unboxing cast in getFieldValueDateTime fails.
            get { return getFieldValueDateTime("OXOTime"); }
        }
    }

    public class RallarexGetLicenseResult : OxoResult
    {
        /// <summary>
        /// License results are always wrapped as API version 2, whatever version is configured.
        /// </summary>
        public RallarexGetLicenseResult(object inner)
            : base(inner, OxoServiceVersion.VERSION_2)
        {
        }

        public int result
        {
            // Convert.ToInt32 accepts any numeric type the field holds, and throws for values
            // outside the int range.
            get { return Convert.ToInt32(getFieldValue("result")); }
        }
    }

    /// <summary>
    /// Adds nothing to OxoResult, so it exposes just the status.
    /// </summary>
    public class RallarexLicenseAppInfo : OxoResult
    {
        public RallarexLicenseAppInfo(object inner)
            : base(inner, OxoServiceVersion.VERSION_2)
        {
        }
    }

    public class OXOLoginResult : OxoResult
    {
        public OXOLoginResult(object inner, OxoServiceVersion version)
            : base(inner, version)
        {
        }

        public String sessionId
        {
            // LoginUser stores this string as the session for later calls.
            get { return getFieldValueString("sessionId"); }
        }
    }
}
