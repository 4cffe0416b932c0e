/*
 * Wraps objects of the generated OxoService proxy types, holding each one in m_inner and reading
 * or writing its public fields by name through reflection. Invoke wrappers get a new proxy object
 * from OxoServiceFactory.CreateInstance, given the simple name of the matching OxoService type,
 * and their setters fill its fields before a call. Result wrappers take an existing proxy object
 * and wrap the fields they expose in further wrappers, passing the service version down to those
 * that take one.
 */
using System;
using System.Reflection;

namespace GallaRen.Service
{
    ///<summary>This class represents a wrapper around the oxoservice Status data structure.</summary>
    public abstract class Status
    {
        ///<summary>The object which we use to forward our management operations to.</summary>
        protected object m_inner;

        public Status()
        {
        }

        ///<value>The integer code from the Status object</value>
        public int code
        {
            get
            {
                // The getter takes its own method name, "get_code", and strips "get_", so it reads
                // the inner object's public field named exactly "code"; renaming the property
                // changes the field looked up. A missing field makes GetField return null and the
                // next call throw.
                string name = MethodBase.GetCurrentMethod().Name.Substring("get_".Length);
                return (int)this.m_inner.GetType().GetField(name).GetValue(this.m_inner);
            }
        }

        ///<value>The label describing the status.</value>
        public string label
        {
            get
            {
                // Same scheme as code: "get_label" yields the field name "label".
                string name = MethodBase.GetCurrentMethod().Name.Substring("get_".Length);
                return (string)this.m_inner.GetType().GetField(name).GetValue(this.m_inner);
            }
        }

    }
}

namespace GallaRen.OxoServiceWrapper
{
    public class RallarexStatus : Service.Status
    {
        /// <summary>
        /// The base getters read "code" and "label" from whatever object is passed here, so it
        /// needs public fields of those names and types.
        /// </summary>
        public RallarexStatus(object inner)
        {
            m_inner = inner;
        }
    }
    public class AdminStatus
    {
        const string STATUS = "status";

        public object m_inner;

        public AdminStatus(object inner)
        {
            m_inner = inner;
        }

        public Status status
        {
            get
            {
                // Inside this namespace the name Status resolves to
                // GallaRen.OxoServiceWrapper.Status below, not the abstract Service.Status, and
                // each read wraps the field's current value anew.
                return new Status(m_inner.GetType().GetField(STATUS).GetValue(m_inner));
            }
        }
    }
    public class Status : Service.Status
    {
        public Status(object inner)
        {
            m_inner = inner;
        }
    }

    public class SetNetworkGlobalPropertiesInvoke
    {
        private const string NETWORK_GLOBAL_PROPERTIES = "networkGlobalProperties";
        private const string SESSION_ID = "sessionId";

        public object m_inner;

        public SetNetworkGlobalPropertiesInvoke(OxoServiceFactory factory)
        {
            // typeof serves only to get the simple name "SetNetworkGlobalPropertiesInvoke" for the
            // factory; the setters below reflect on the type of the object the factory returns.
            string typeName = typeof(OxoService.SetNetworkGlobalPropertiesInvoke).Name;
            m_inner = factory.CreateInstance(typeName);
        }

        public NetworkGlobalProperties networkGlobalProperties
        {
            set
            {
                // Stores the wrapper's inner proxy object, not the wrapper, so the field gets a
                // value of the type it declares; a null value throws NullReferenceException.
                m_inner.GetType().GetField(NETWORK_GLOBAL_PROPERTIES).SetValue(m_inner, value.m_inner);
            }
        }

        public String sessionId
        {
            set
            {
                m_inner.GetType().GetField(SESSION_ID).SetValue(m_inner, value);
            }
        }
    }
    public class SetNetworkGlobalPropertiesResult
    {
        private const string STATUS = "status";

        private object m_inner;

        public SetNetworkGlobalPropertiesResult(object inner)
        {
            m_inner = inner;
        }

        public RallarexStatus status
        {
            get
            {
                // Each read wraps the current "status" field; that wrapper's code and label are
                // fetched by reflection only when they are read.
                return new RallarexStatus(m_inner.GetType().GetField(STATUS).GetValue(m_inner));
            }
        }
    }

    public class getOXOuserProfileInvoke
    {
        private const string LOGIN_NAME = "loginName";
        private const string SESSION_ID = "sessionId";

        public object m_inner;

        public getOXOuserProfileInvoke(OxoServiceFactory factory)
        {
            string typeName = typeof(OxoService.getOXOuserProfileInvoke).Name;
            m_inner = factory.CreateInstance(typeName);
        }

        public String loginName
        {
            set
            {
                m_inner.GetType().GetField(LOGIN_NAME).SetValue(m_inner, value);
            }
        }

        public String sessionId
        {
            set
            {
                m_inner.GetType().GetField(SESSION_ID).SetValue(m_inner, value);
            }
        }
    }

    public class OXOUserFromAppInvoke
    {
        private const string LOGIN_NAME = "loginName";
        private const string APP = "app";

        public object m_inner;

        public OXOUserFromAppInvoke(OxoServiceFactory factory)
        {
            string typeName = typeof(OxoService.OXOUserFromAppInvoke).Name;
            m_inner = factory.CreateInstance(typeName);
        }

        public String loginName
        {
            set
            {
                m_inner.GetType().GetField(LOGIN_NAME).SetValue(m_inner, value);
            }
        }
        public String app
        {
            set
            {
                m_inner.GetType().GetField(APP).SetValue(m_inner, value);
            }
        }
    }
    public class GetNetworkGlobalPropertiesResult : OxoFieldAccessor
    {
        private const string STATUS = "status";
        private const string NETWORK_GLOBAL_PROPERTIES = "networkGlobalProperties";
        /// <summary>
        /// The version is kept so that the NetworkGlobalProperties handed out below carries the
        /// same one as this result.
        /// </summary>
        public GetNetworkGlobalPropertiesResult(object inner, OxoServiceVersion version)
            : base(version)
        {
            m_inner = inner;
        }
        public RallarexStatus status
        {
            get
            {
                return new RallarexStatus(m_inner.GetType().GetField(STATUS).GetValue(m_inner));
            }
        }

        public NetworkGlobalProperties networkGlobalProperties
        {
            get
            {
                return new NetworkGlobalProperties(m_inner.GetType().GetField(NETWORK_GLOBAL_PROPERTIES).GetValue(m_inner), version);
            }
        }
    }

    public class NetworkGlobalProperties : OxoFieldAccessor
    {
        public const string TOPOLOGY = "topology";
        public const string API_VERSION = "api_version";
        private const string OXO_NODES = "oxoNodes";

        /// <summary>
        /// Builds a new proxy object through the factory and takes the factory's version; the other
        /// constructor wraps an existing one.
        /// </summary>
        public NetworkGlobalProperties(OxoServiceFactory factory)
            : base(factory.version)
        {
            string typeName = typeof(OxoService.NetworkGlobalProperties).Name;
            m_inner = factory.CreateInstance(typeName);
        }
        public NetworkGlobalProperties(object inner, OxoServiceVersion version)
            : base(version)
        {
            m_inner = inner;
        }

        public OXONode[] getOxoNodes()
        {
            // A null field gives an empty array rather than null. Each element is wrapped with
            // this object's version, so three proxy nodes give three OXONode wrappers in the same
            // order.
            Array oxoNodes = (Array)m_inner.GetType().GetField(OXO_NODES).GetValue(m_inner);
            int count = 0;
            if (oxoNodes != null)
            {
                count = oxoNodes.Length;
            }
            OXONode[] nodes = new OXONode[count];
            for (int i = 0; i < count; i++)
            {
                object inner = oxoNodes.GetValue(i);
                nodes[i] = new OXONode(inner, version);
            }
            return nodes;
        }

        /// <summary>
        /// Non-empty input builds an array whose element type is the runtime type of the first
        /// node's inner object and copies every node's inner object into it. Empty input stores a
        /// zero-length array of the field's declared element type, so this call never leaves the
        /// field null. A null argument throws at Length.
        /// </summary>
        public void setOxoNodes(OXONode[] oxoNodes)
        {
            int count = oxoNodes.Length;
            if (count > 0)
            {
                // The cast to object[] works only because the element type is a reference type, so
                // the typed array can be viewed as object[] by array covariance.
                object[] nodes = (object[])Array.CreateInstance(oxoNodes[0].m_inner.GetType(), count);
                for (int i = 0; i < count; i++)
                {
                    nodes.SetValue(oxoNodes[i].m_inner, i);
                }
                m_inner.GetType().GetField(OXO_NODES).SetValue(m_inner, nodes);
            }
            else
            {
                FieldInfo field = m_inner.GetType().GetField(OXO_NODES);
                field.SetValue(m_inner, Array.CreateInstance(field.FieldType.GetElementType(), 0));
            }
        }
    }


    /// <summary>
    /// This class represents a wrapper around the oxoservice OXONode
    /// data structure.
    /// </summary>
    public class OXONode : OxoFieldAccessor
    {
        /// <summary>
        /// Field names of the proxy OXONode, passed to the base class's field accessors, as the
        /// tests do with OXONode.NAME.
        /// </summary>
        public const string GUID = "guid";
        public const string NAME = "name";
        public const string IP_ADDRESS = "ipAddress";
        public const string HTTP_PORT = "httpPort";
        public const string HTTPS_PORT = "httpsPort";
        public const string SITE_TYPE = "siteType";
        public const string LAST_SYNC_DATE = "lastSyncDate";
        public const string SYNC_INFO = "syncInfo";
        public const string LOCAL_PBK_STATE = "localPbkState";
        public const string MODEM_NUMBER = "modemNumber";
        public const string V24_PORT = "v24port";
        public const string API_VERSION = "api_version";

        public OXONode(OxoServiceFactory factory)
            : base(factory.version)
        {
            string typeName = typeof(OxoService.OXONode).Name;
            m_inner = factory.CreateInstance(typeName);
        }

        public OXONode(object inner, OxoServiceVersion version)
            : base(version)
        {
            m_inner = inner;
        }
    }
}
