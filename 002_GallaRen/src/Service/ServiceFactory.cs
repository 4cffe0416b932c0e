/*
 * Creates version-specific objects by reflection. A factory holds the current version, and
 * CreateInstance builds a full type name from the namespace at that version's index and
 * instantiates it from the calling assembly. OxoServiceFactory supplies the two namespaces and
 * offers one Create method per wrapper type; each passes the factory itself, so the new object can
 * read the version and call CreateInstance.
 */
using System;
using System.Reflection;

namespace GallaRen.Service
{
    public abstract class ServiceFactory
    {
        /// <summary>
        /// Cast to int and used as an index into GetNamespaces, so every value of the version enum
        /// must lie within that array's bounds or CreateInstance throws IndexOutOfRangeException.
        /// </summary>
        protected ServiceVersion m_currentVersion;

        public object CreateInstance(string typeName)
        {
            // Types are looked up in the assembly of the method that called CreateInstance, and
            // only its first module is searched.
            Module[] modules = Assembly.GetCallingAssembly().GetModules(false);
            // For example, with a version whose integer value is 1 and typeName "XmlOxoService",
            // this becomes the namespace of OxoService.XmlOxoService followed by ".XmlOxoService".
            string fullyQualifiedTypeName = GetNamespaces()[(int)m_currentVersion] + "." + typeName;
            // Module.GetType returns null for an unknown name, and Activator.CreateInstance then
            // throws ArgumentNullException.
            Type type = modules[0].GetType(fullyQualifiedTypeName);
            // The resolved type needs a public parameterless constructor.
            return Activator.CreateInstance(type);
        }

        protected abstract String[] GetNamespaces();
    }
}

namespace GallaRen.OxoServiceWrapper
{
    /// <summary>
    /// Class for dynamically creating instances of .net objects in the
    /// oxoservice wrapper library. Employing reflection, class instances
    /// can be created based on the globally configured API version (see
    /// OxoServiceVersion).
    /// </summary>
    public class OxoServiceFactory : Service.ServiceFactory
    {
        /// <summary>
        /// Order matters: index 0 is the OXO400 namespace and index 1 the OxoService namespace, and
        /// each version selects the entry at its integer value.
        /// </summary>
        private static String[] m_namespaces = { typeof(GallaRen.OxoServiceOXO400.XmlOxoService).Namespace, typeof(OxoService.XmlOxoService).Namespace };


        public OxoServiceFactory(OxoServiceVersion version)
        {
            m_currentVersion = version;
        }

        /// <summary>
        /// The setter changes the namespace used by later CreateInstance calls; an XmlOxoService
        /// built earlier keeps the version copied in its constructor.
        /// </summary>
        public OxoServiceVersion version
        {
            get
            {
                return (OxoServiceVersion)m_currentVersion;
            }
            set
            {
                m_currentVersion = value;
            }
        }

        protected override String[] GetNamespaces()
        {
            return m_namespaces;
        }

        /// <summary>
        /// Each Create method passes the factory rather than a bare version, so the new object
        /// resolves its proxy type from the factory's version at the moment it is built.
        /// </summary>
        public XmlOxoService CreateXmlOxoService() 
        {
            return new XmlOxoService(this);
        }

        public getOXOuserProfileInvoke CreategetOXOuserProfileInvoke() 
        {
            return new getOXOuserProfileInvoke(this);
        }

        public OXOUserFromAppInvoke CreateOXOUserFromAppInvoke() 
        {
            return new OXOUserFromAppInvoke(this);
        }

        public OXOuserProfile CreateOXOuserProfile() 
        {
            return new OXOuserProfile(this);
        }

        public OXOGlobalProperties CreateOXOGlobalProperties() 
        {
            return new OXOGlobalProperties(this);
        }

        public NotifyCallLogOptions CreateNotifyCallLogOptions() 
        {
            return new NotifyCallLogOptions(this);
        }

        public NotifyVoiceMailOptions CreateNotifyVoiceMailOptions()
        {
            return new NotifyVoiceMailOptions(this);
        }

        public OXOGlobalPropertiesInvoke CreateOXOGlobalPropertiesInvoke() 
        {
            return new OXOGlobalPropertiesInvoke(this);
        }

        public setOXOUserProfileInvoke CreatesetOXOUserProfileInvoke()
        {
            return new setOXOUserProfileInvoke(this);
        }

        public SetNetworkGlobalPropertiesInvoke CreateSetNetworkGlobalPropertiesInvoke()
        {
            return new SetNetworkGlobalPropertiesInvoke(this);
        }

        public OXONode CreateOXONode()
        {
            return new OXONode(this);
        }



        public GetOXOUserStateInvoke CreateGetOXOUserStateInvoke()
        {
            return new GetOXOUserStateInvoke(this);
        }

        public SetOXOUserStateInvoke CreateSetOXOUserStateInvoke()
        {
            return new SetOXOUserStateInvoke(this);
        }

        public OXOUserState CreateOXOUserState()
        {
            return new OXOUserState(this);
        }

        public RallarexStaticState CreateRallarexStaticState()
        {
            return new RallarexStaticState(this);
        }

        public RallarexForwardState CreateRallarexForwardState()
        {
            return new RallarexForwardState(this);
        }

        public NomadicState CreateNomadicState()
        {
            return new NomadicState(this);
        }

        public setOXOTimeInvoke CreatesetOXOTimeInvoke()
        {
            return new setOXOTimeInvoke(this);
        }

        public NetworkGlobalProperties CreateNetworkGlobalProperties()
        {
            return new NetworkGlobalProperties(this);
        }


    }
}
