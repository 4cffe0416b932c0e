/*
 * Enum types the service wrapper works with, each numbered explicitly.
 */
using System.Web.Services.Protocols;
using System.Xml.XPath;

namespace GallaRen.OxoServiceWrapper {
    public enum RallarexOverflowType { NO_OVERFLOW=0 };
    public enum RallarexForwardType { IMMEDIATE=0, NO_FORWARD=1, ON_BUSY=2, ON_NO_ANSWER=3 };
    public enum RallarexForwardTargetType { NONE, NUMBER, TEXT_MESSAGE, VOICE_MAIL };
    /// <summary>
    /// Service-side PRIVATE_PHONE is 0, not 2, so convert between the two types by name, not by
    /// cast.
    /// </summary>
    public enum NomadicMode { LOCAL = 1, PRIVATE_PHONE = 2 };
}
