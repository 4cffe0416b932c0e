using System;
using GallaRen.OxoServiceWrapper;
using Xunit;

namespace GallaRen.Tests
{
    /// <summary>The versioned wrapper's calls beside the ones the client makes, against the stand-in.</summary>
    public class OxoServiceWrapperTests : IClassFixture<StandIn>
    {
        /// <summary>
        /// "2.0" has major 2, so the factory works with VERSION_2.
        /// </summary>
        private readonly OxoServiceFactory m_factory = new OxoServiceFactory(OxoServiceVersion.FromAPIVersion("2.0"));
        private readonly XmlOxoService m_service;
        private readonly string m_session;

        public OxoServiceWrapperTests(StandIn server)
        {
            m_service = m_factory.CreateXmlOxoService();
            m_service.Url = "http://localhost:" + server.Port + "/services/XmlOxo";
            m_session = m_service.login("1001", "1234").sessionId;
        }

        [Fact]
        public void UserStateIsReadAndWritten()
        {
            GetOXOUserStateInvoke get = m_factory.CreateGetOXOUserStateInvoke();
            get.sessionId = m_session;
            get.loginName = "jdupont";
            OXOUserState state = m_service.getOXOUserState(get).oxoUserState;
            Assert.Equal("1001", state.getFieldValueString(OXOUserState.MAIN_NUMBER));
            RallarexStaticState staticState = state.staticState;
            staticState.setFieldValueBool(RallarexStaticState.DO_NOT_DISTURB_ACTIVATED, true);
            // The changed static state is set back on the state, which is then sent whole; the
            // second read shows that the flag was stored.
            state.staticState = staticState;
            SetOXOUserStateInvoke set = m_factory.CreateSetOXOUserStateInvoke();
            set.sessionId = m_session;
            set.loginName = "jdupont";
            set.oxoUserState = state;
            Assert.Equal(0, m_service.setOXOUserState(set).code);
            Assert.True((bool)m_service.getOXOUserState(get).oxoUserState.staticState.getFieldValue(RallarexStaticState.DO_NOT_DISTURB_ACTIVATED));
            set.sessionId = "expired";
            Assert.Equal(RallarexError.REJ_BAD_SESSIONID, m_service.setOXOUserState(set).code);
        }

        [Fact]
        public void PbxTimeIsSetAndRead()
        {
            setOXOTimeInvoke set = m_factory.CreatesetOXOTimeInvoke();
            set.sessionId = m_session;
            set.OXOTime = DateTime.Now.AddHours(1);
            Assert.Equal(0, m_service.setOXOTime(set).code);
            OXOTimeResult time = m_service.getOXOTime(DateTime.Now.ToString("s"));
            Assert.Equal(0, time.status.code);
            Assert.InRange((time.OXOTime - DateTime.Now).TotalMinutes, 58, 62);
        }

        [Fact]
        public void NetworkNodesAreSetAndRead()
        {
            NetworkGlobalProperties network = m_factory.CreateNetworkGlobalProperties();
            network.setFieldValueLong(NetworkGlobalProperties.TOPOLOGY, 1);
            OXONode node = m_factory.CreateOXONode();
            node.setFieldValue(OXONode.NAME, "site2");
            node.setFieldValue(OXONode.IP_ADDRESS, "localhost");
            // With one node, setOxoNodes builds a one-element array typed after that node's proxy
            // object.
            network.setOxoNodes(new[] { node });
            SetNetworkGlobalPropertiesInvoke set = m_factory.CreateSetNetworkGlobalPropertiesInvoke();
            set.sessionId = m_session;
            set.networkGlobalProperties = network;
            Assert.Equal(0, m_service.setNetworkGlobalProperties(set).status.code);
            NetworkGlobalProperties read = m_service.getNetworkGlobalPropertiesFromApp("Wizard").networkGlobalProperties;
            Assert.Equal(1L, read.getFieldValueLong(NetworkGlobalProperties.TOPOLOGY));
            Assert.Equal("site2", read.getOxoNodes()[0].getFieldValueString(OXONode.NAME));
        }

        [Fact]
        public void TheApplicationLicenceIsRefused()
        {
            RallarexGetLicenseResult licence = m_service.GetOXOAppLicense(m_session);
            Assert.NotEqual(0, licence.status.code);
            Assert.Equal((int)GallaRen.OxoService.RallarexLicenseResultInfo.LICENSE_REFUSED, licence.result);
            Assert.NotEqual(0, m_service.FreeOxoAppLicense(m_session).code);
            Assert.NotEqual(0, m_service.GetOxoAppLicenseInfo(m_session, 0, 0).status.code);
        }
    }
}
