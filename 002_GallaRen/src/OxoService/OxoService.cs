/*
 * Defines plain data classes that XmlSerializer maps to SOAP-encoded types for license, user
 * profile, time and global property messages. Each public field is serialized as an element named
 * after the field, and each SoapType attribute fixes the type name and namespace used on the wire.
 * The Invoke classes carry a sessionId with the payload to send, while the result classes and
 * AdminStatus carry a status beside the returned data. The classes nest: setOXOUserProfileInvoke
 * wraps an OXOuserProfile that holds its notification option objects, and OXOGlobalProperties
 * holds an array of ShortOXOUser entries.
 */
using System;
using System.Xml.Serialization;

namespace GallaRen.OxoService
{
	[System.Xml.Serialization.SoapTypeAttribute("RallarexLicenseAppInfo", "xmlapi.lormevan.com/oxo/types")]
	public class RallarexLicenseAppInfo {
    
		public RallarexStatus status;
    
		/// <summary>
		/// ushort fields take only 0 to 65535, so a negative or larger value in a message cannot be
		/// read into them.
		/// </summary>
		public ushort licAppConsumed;
    
		public ushort licAppTotal;
    
		public ushort licAppValidity;
	}

	[System.Xml.Serialization.SoapTypeAttribute("RallarexGetLicenseResult", "xmlapi.lormevan.com/oxo/types")]
	public class RallarexGetLicenseResult {
    
		public RallarexStatus status;
    
		public RallarexLicenseResultInfo result;
    
		public RallarexLicenseType licType;
    
		public RallarexProfileType licAppObtained;
    
		public RallarexProfileType licAppRequested;
    
		public ushort licSoftRelease;
    
		public ushort licAppValidity;
	}

	[System.Xml.Serialization.SoapTypeAttribute("RejectedLine", "xmlapi.lormevan.com/oxo/types")]
	public class RejectedLine {
    
		public string dirNumber;
    
		public string license;
	}

	/// <summary>
	/// status uses the Status type rather than RallarexStatus as the result classes do. content
	/// holds zero or more RejectedLine entries and is null when the element is absent.
	/// </summary>
	[System.Xml.Serialization.SoapTypeAttribute("AdminStatus", "xmlapi.lormevan.com/oxo/types")]
	public class AdminStatus {
    
		public Status status;
    
		public RejectedLine[] content;
	}

	[System.Xml.Serialization.SoapTypeAttribute("setOXOUserProfileInvoke", "xmlapi.lormevan.com/oxo/types")]
	public class setOXOUserProfileInvoke {
    
		public string sessionId;
    
		public string loginName;
    
		public OXOuserProfile oxoUserProfile;
	}
	
	/// <summary>
	/// A full user record. When an element is absent, value-type fields such as pwdStatus and the
	/// long settings stay 0, while strings and nested option objects stay null.
	/// </summary>
	[System.Xml.Serialization.SoapTypeAttribute("OXOuserProfile", "xmlapi.lormevan.com/oxo/types")]
	public class OXOuserProfile {
    
		public string name;

		public string name2;

		public string firstName;

		public string firstName2;

		public string loginName;

		public string mainNumber;

		public string site;

		public long pwdStatus;

		public string setType;

		public string tandemNumber;
    
		public string vmailNumber;
    
		public string vmailType;
    
		public string emailAddress;
    
		public string emailNotificationAddress;

		/// <summary>
		/// The option objects are serialized nested inside the profile, unlike OXOGlobalProperties,
		/// whose default notification options are plain long values.
		/// </summary>
		public NotifyVoiceMailOptions vmailNotificationOptions;

		public long pimphony_type;

		public long pimphony_profil;

		public long pimphony_topology;
    
		public string pimphony_macAddress;
    
		public string pimphony_ipAddress;
    
		public long onlineUpdate_enabled;
    
		public long onlineUpdate_byUser;
    
		public	long onlineUpdate_check;
    
		public	long onlineUpdate_auto;
    
		public	long onlineUpdate_toBeUpdated;
    
		public string pimphony_installedVersion;
    
		public string	pimphony_currentVersion;
    
		public long pimphony_state;
    
		public long nomadic;
    
		public NotifyCallLogOptions callNotificationOptions;
    
		public	long user_state;

		public string mobilePhoneNumber;

		public string homePhoneNumber;

		public string otherPhoneNumber;

		public long rights;
		
		public string extension1;

		public string extension2;

		public string extension3;
	
	}

	[System.Xml.Serialization.SoapTypeAttribute("NotifyVoiceMailOptions", "xmlapi.lormevan.com/oxo/types")]
	public class NotifyVoiceMailOptions {
        
		public bool notify;
    
		public bool url;
        		
		public bool attachment;
		
		public bool autodelete; 
	}

    [System.Xml.Serialization.SoapTypeAttribute("NotifyCallLogOptions", "xmlapi.lormevan.com/oxo/types")]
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

    [System.Xml.Serialization.SoapTypeAttribute("OXOuserProfileResult", "xmlapi.lormevan.com/oxo/types")]
    public class OXOuserProfileResult {
        
        public RallarexStatus status;
        
        public OXOuserProfile oxoUserProfile;
    }

    [System.Xml.Serialization.SoapTypeAttribute("getOXOuserProfileInvoke", "xmlapi.lormevan.com/oxo/types")]
    public class getOXOuserProfileInvoke {
        
        public string sessionId;
        
        public string loginName;
    }

	[System.Xml.Serialization.SoapTypeAttribute("setOXOTimeInvoke", "xmlapi.lormevan.com/oxo/types")]
	public class setOXOTimeInvoke {
    
		public string sessionId;
    
		public System.DateTime OXOTime;
	}

	[System.Xml.Serialization.SoapTypeAttribute("OXOTimeResult", "xmlapi.lormevan.com/oxo/types")]
	public class OXOTimeResult {
    
		public RallarexStatus status;
    
		public System.DateTime OXOTime;
    
		/// <summary>
		/// DataType duration marks this string as an xsd duration; the text is carried as is, so
		/// any parsing is left to the caller.
		/// </summary>
		[System.Xml.Serialization.SoapElementAttribute(DataType="duration")]
		public string OXODiffTime;
	}
	
	[System.Xml.Serialization.SoapTypeAttribute("OXOGlobalPropertiesInvoke", "xmlapi.lormevan.com/oxo/types")]
	public class OXOGlobalPropertiesInvoke {
    
		public string sessionId;
    
		public OXOGlobalProperties oxoGlobalProperties;
	}

	[System.Xml.Serialization.SoapTypeAttribute("OXOGlobalProperties", "xmlapi.lormevan.com/oxo/types")]
	public class OXOGlobalProperties {
    
		public string guid;
    
		public string name;
    
		public string ipAddress;
    
		public long httpPort;
    
		public long httpsPort;
    
		public long siteType;

		public System.DateTime lastSyncDate;
    
		public string syncInfo;
    
		public long localPbkState;
    
		public string modemNumber;
    
		public long v24port;
    
		public string api_version;
    
		public string oxo_release;
    
		public string	oxo_cpuid;
    
		public string onlineUpdate_url;
    
		public long defaultOnlineUpdate_enabled;
    
		public long defaultOnlineUpdate_byUser;
    
		public long defaultOnlineUpdate_check;
    
		public long defaultOnlineUpdate_auto;
    
		public long onlineUpdate_oneTouchUpdate;
    
		public string onlineUpdate_path;
    
		public long onlineUpdate_lan;
    
		public string pimphony_lastVersion;
    
	  	public long defaultVmailNotificationOptions;
    
   		public long defaultCallNotificationOptions;
    
   		public long defaultPimphony_profil;
    
   		public long defaultPimphony_topology;
    
		public string	oxo_customerIDName;
    
		public string	oxo_customerIDAddress;
    
		public string	oxo_customerIDPerson;
    
		public string	oxo_customerPhone;
    
		public string	oxo_customerFax;
    
		public string vmailNotification_server;
    
		public long vmailNotification_inService;
    
		public string	voIpBoardAddress;
    
		/// <summary>
		/// availableLanguages and shortOXOUser are arrays that stay null rather than empty when
		/// their elements are absent.
		/// </summary>
		public string[] availableLanguages;

		public string extension1;
        
		public string extension2;
        
		public string extension3;

		public  ShortOXOUser[]  shortOXOUser;
	}

	

	/// <summary>
	/// Carries the identity fields of OXOuserProfile (names, login, main number, site, password
	/// status and extensions) without its settings, as the per-user entries listed inside
	/// OXOGlobalProperties.
	/// </summary>
	[System.Xml.Serialization.SoapTypeAttribute("ShortOXOUser", "xmlapi.lormevan.com/oxo/types")]
	public class  ShortOXOUser {
	    
		public  string name;
	
		public  string name2;
	
		public  string firstName;
	
		public  string firstName2;

		public  string	loginName;
	
		public  string mainNumber;
	
		public  string site;
	
		public long pwdStatus;
	
		public string extension1;
	
		public string extension2;
	
		public string extension3;
	}

}
