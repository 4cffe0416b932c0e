using System;
using System.Text.RegularExpressions;
using Xunit;

namespace GallaRen.Tests
{
    /// <summary>The Central Services client against the stand-in, as the wizard calls it.</summary>
    public class CentralServicesTests : IClassFixture<StandIn>
    {
        private readonly StandIn m_server;
        private readonly CaocCentralServices m_client = new CaocCentralServices();

        public CentralServicesTests(StandIn server)
        {
            m_server = server;
            Assert.Equal(0, m_client.SetConnectionParameters2("localhost", server.Port, false, 10000));
        }

        private void Login(string login, string password, int expected)
        {
            Assert.Equal(expected, m_client.LoginUser(login, password));
        }

        [Fact]
        public void CapabilitiesAndTheUserListComeFromTheServer()
        {
            long caps = 0;
            Assert.Equal(0, m_client.GetCapabilities(ref caps));
            // Masking leaves CS_CAPS_GLOBAL only if that bit is set in caps, whatever other bits
            // the server reports.
            Assert.Equal(CaocCentralServices.CS_CAPS_GLOBAL, caps & CaocCentralServices.CS_CAPS_GLOBAL);
            int count = 0;
            Assert.Equal(0, m_client.GetUsers(ref count));
            Assert.Equal(3, count);
            CSUser user = new CSUser();
            Assert.Equal(0, m_client.ReadUserAt(0, user));
            Assert.Equal(new[] { "Dupont", "Jean", "1001" }, new[] { user.LastName, user.FirstName, user.EDN });
            // The three users take indexes 0 to 2, so 3 is the first index out of range.
            Assert.Equal(RallarexError.REJ_CS_INDEX_OUT_OF_RANGE, m_client.ReadUserAt(3, user));
        }

        [Fact]
        public void PropertiesAreReadAfterTheFetchAndCheckedByNameAndType()
        {
            string text = null;
            int number = 0, availability = 0;
            // Nothing has been fetched before GetGlobalProperties, and there is no session id
            // before LoginUser, so each of these calls gets its own refusal code.
            Assert.Equal(RallarexError.REJ_CS_PROPERTY_NOT_RETRIEVED, m_client.ReadGlobalPropertyString("OXO_release", ref text, ref availability));
            Assert.Equal(RallarexError.REJ_CS_SESSIONID_IS_NULL, m_client.GetUserProperties());
            Login("1001", "1234", 0);
            Assert.Equal(0, m_client.GetGlobalProperties());
            Assert.Equal(0, m_client.GetUserProperties());
            Assert.Equal(0, m_client.ReadGlobalPropertyString("OXO_customerIDTelephone", ref text, ref availability));
            Assert.Equal("100", text);
            Assert.Equal(1, availability);
            Assert.Equal(0, m_client.ReadGlobalPropertyInt("OnlineUpdate_enabled", ref number, ref availability));
            Assert.Equal(1, number);
            Assert.Equal(0, m_client.ReadUserPropertyInt(CSUserData.PIMPHONY_PROFIL, ref number, ref availability));
            Assert.Equal(1, number);
            Assert.Equal(3, availability);
            Assert.Equal(RallarexError.REJ_CS_PROPERTY_INCOMPATIBLE_TYPE, m_client.WriteUserPropertyInt(CSUserData.USER_VMAIL_NOTIF_OPT, 3));
            Assert.Equal(0, m_client.ReadUserPropertyInt(CSUserData.USER_VMAIL_NOTIF_OPT, ref number, ref availability));
            // The refused write left the stored value, which reads back as 5, bits 1 and 4.
            Assert.Equal(1 | 4, number);
            // Name and type are checked separately: unknown names give NAME_NOT_EXIST, and known
            // names read or written as the other type give INCOMPATIBLE_TYPE.
            Assert.Equal(RallarexError.REJ_CS_PROPERTY_NAME_NOT_EXIST, m_client.ReadGlobalPropertyString("NoSuchProperty", ref text, ref availability));
            Assert.Equal(RallarexError.REJ_CS_PROPERTY_NAME_NOT_EXIST, m_client.ReadUserPropertyString("noSuchField", ref text, ref availability));
            Assert.Equal(RallarexError.REJ_CS_PROPERTY_INCOMPATIBLE_TYPE, m_client.ReadUserPropertyInt(CSUserData.USER_NAME, ref number, ref availability));
            Assert.Equal(RallarexError.REJ_CS_PROPERTY_INCOMPATIBLE_TYPE, m_client.WriteUserPropertyString(CSUserData.USER_RIGHTS, "7"));
        }

        [Fact]
        public void AWrittenProfileIsCommittedToTheServer()
        {
            using (StandIn own = new StandIn())
            {
                CaocCentralServices client = new CaocCentralServices();
                client.SetConnectionParameters2("localhost", own.Port, false, 10000);
                Assert.Equal(0, client.LoginUser("jdupont", "1234"));
                Assert.Equal(0, client.GetUserProperties());
                Assert.Equal(0, client.WriteUserPropertyInt(CSUserData.PIMPHONY_PROFIL, 3));
                Assert.Equal(0, client.WriteUserPropertyString(CSUserData.PIMPHONY_CURRENT_VERSION, "4.2.7"));
                Assert.Equal(0, client.CommitUserProperties());
                // The pattern requires the login name before the two written values in the saved
                // file, with any text, newlines included, between them.
                Assert.Matches("<loginName>jdupont</loginName>(.|\\n)*<pimphony_profil>3</pimphony_profil>(.|\\n)*<pimphony_currentVersion>4.2.7<", own.Data);
            }
        }

        [Fact]
        public void LoginRefusesUnknownUsersAndBadPasswordsAndLocksAtTheThird()
        {
            Login("9999", "1234", RallarexError.REJ_UNKNOWN_USER);
            Login("1003", "0000", RallarexError.REJ_INCORRECT_PASSWORD);
            Login("1003", "0000", RallarexError.REJ_INCORRECT_PASSWORD);
            Login("1003", "0000", RallarexError.REJ_BLOCKED_LOGIN);
            Login("1003", "4321", RallarexError.REJ_BLOCKED_LOGIN);
        }

        [Fact]
        public void APasswordToChangeIsChangedThroughTheSession()
        {
            Login("1002", "0000", RallarexError.REJ_PASSWORD_TO_CHANGE);
            Assert.Equal(RallarexError.REJ_INCORRECT_PASSWORD, m_client.ChangePassword("1111", "2468"));
            Assert.Equal(0, m_client.ChangePassword("0000", "2468"));
            Login("1002", "2468", 0);
        }

        [Fact]
        public void AGivenSessionIsReusedAndABadOneRefused()
        {
            Login("1001", "1234", 0);
            CaocCentralServices other = new CaocCentralServices();
            other.SetConnectionParameters2("127.0.0.1", m_server.Port, false, 10000);
            Assert.Equal(RallarexError.REJ_CS_SESSIONID_IS_NULL, other.SetSessionId(null));
            // A non-null id is accepted locally without asking the server; only the first server
            // call finds it unknown.
            Assert.Equal(0, other.SetSessionId("not-a-session"));
            Assert.Equal(0, other.SetSessionUser("jdupont"));
            Assert.Equal(RallarexError.REJ_BAD_SESSIONID, other.GetUserProperties());
            Assert.Equal(0, other.SetSessionId(SessionOf(m_client)));
            Assert.Equal(0, other.GetUserProperties());
        }

        private static string SessionOf(CaocCentralServices client)
        {
            // Reads the private m_sessionId field by reflection to hand the first client's live
            // session to the second.
            return (string)typeof(CaocCentralServices).GetField("m_sessionId", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(client);
        }

        [Fact]
        public void AnUnreachableServerGivesTheConnectionCodes()
        {
            CaocCentralServices client = new CaocCentralServices();
            // A blank host is refused at once. Nothing listens on the free port, since FreePort
            // closes its probe, so the next calls fail to connect.
            Assert.Equal(RallarexError.REJ_CS_UNVALID_HOSTNAME, client.SetConnectionParameters2(" ", 80, false, 1000));
            client.SetConnectionParameters2("127.0.0.1", StandIn.FreePort(), false, 5000);
            long caps = 7;
            Assert.Equal(RallarexError.REJ_CS_CONNECTION_FAILED, client.GetCapabilities(ref caps));
            // The failed call sets the output to 0 instead of leaving the 7 passed in.
            Assert.Equal(0, caps);
            string error = null;
            Assert.Equal(RallarexError.REJ_CS_CONNECTION_FAILED, client.TestConnectionParameters(StandIn.FreePort(), false, ref error));
            Assert.NotEmpty(error);
            Assert.Equal(0, m_client.TestConnectionParameters(m_server.Port, false, ref error));
        }
    }
}
