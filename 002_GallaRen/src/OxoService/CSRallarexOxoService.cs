/*
 * Enumerations exchanged as SOAP-encoded types with the phone-system service; each
 * SoapTypeAttribute sets the XML type name and namespace that XmlSerializer uses, and values go on
 * the wire by member name.
 */
namespace GallaRen.OxoService {
    using System.Xml.Serialization;
    using System;

    /// <summary>
    /// Members without explicit values number from 0 in declaration order, so PRIVATE_PHONE is 0
    /// and LOCAL is 1.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("NomadicMode", "xmlapi.alcatel.com/oxo/types")]
    public enum NomadicMode {
        PRIVATE_PHONE,
        LOCAL,
    }

    [System.Xml.Serialization.SoapTypeAttribute("RallarexProfileType", "xmlapi.alcatel.com/oxo/types")]
    public enum RallarexProfileType {
        BASIC,
        PRO,
        TEAM,
        OPERATOR,
    }

    [System.Xml.Serialization.SoapTypeAttribute("TopologyType", "xmlapi.alcatel.com/oxo/types")]
    [System.FlagsAttribute()]
    public enum TopologyType {
        TOPOLOGY_MONOSITE = 0,
        TOPOLOGY_MULTISITE = 1,
    }

    [System.Xml.Serialization.SoapTypeAttribute("SiteTypeFlags", "xmlapi.alcatel.com/oxo/types")]
    [System.FlagsAttribute()]
    public enum SiteTypeFlags {
        SITE_MONOSITE = 0,
        SITE_STANDALONE = 1,
        SITE_REFERENCE = 2,
        SITE_SECONDARY = 3,
        SITE_LOCAL = 4,
    }

    /// <summary>
    /// These two types carry a different XML namespace string from the four types above.
    /// </summary>
    [System.Xml.Serialization.SoapTypeAttribute("RallarexLicenseType", "xmlapi.lormevan.com/oxo/types")]
    public enum RallarexLicenseType {
        CTI_NORMAL,
        CTI_TEMP,
    }

    [System.Xml.Serialization.SoapTypeAttribute("RallarexLicenseResultInfo", "xmlapi.lormevan.com/oxo/types")]
    public enum RallarexLicenseResultInfo {
        LICENSE_GRANTED,
        LICENSE_REFUSED,
    }
}
