/*
 * Checks the error helpers: message lookup by code, mapping of exceptions to codes, the trace file
 * and the per-assembly settings file.
 */
using System;
using System.IO;
using System.Net;
using System.Reflection;
using System.Xml;
using Xunit;

namespace GallaRen.Tests
{
    public class ErrorManagementTests
    {
        [Fact]
        public void MessagesNameKnownCodesAndSayUnknownForOthers()
        {
            Assert.Equal("ERROR - BadPassword", RallarexError.GetMessageFromError(RallarexError.REJ_INCORRECT_PASSWORD));
            Assert.Equal("Unknown ERROR (12345)", RallarexError.GetMessageFromError(12345));
            RallarexError.AddMessageWithError(777, "ERROR - ");
            // Registering only the bare prefix still leaves the code reported in the unknown form.
            Assert.Equal("Unknown ERROR (777)", RallarexError.GetMessageFromError(777));
        }

        [Fact]
        public void ExceptionsBecomeCodesThroughTheInvocationWrapper()
        {
            // The TargetInvocationException is unwrapped, so the Timeout status of the inner
            // WebException decides the code.
            Assert.Equal(RallarexError.REJ_CS_TIMEOUT_EXPIRED,
                RallarexError.ManageException(new TargetInvocationException(new WebException("t", WebExceptionStatus.Timeout))));
            Assert.Equal(RallarexError.REJ_CS_CONNECTION_FAILED,
                RallarexError.ManageException(new WebException("r", WebExceptionStatus.ConnectFailure)));
            Assert.Equal(RallarexError.REJ_CS_XML_PARSING_ERROR, RallarexError.ManageException(new XmlException("x")));
            Assert.Equal(RallarexError.REJ_CS_INTERNAL_ERROR, RallarexError.ManageException(new InvalidOperationException()));
        }

        [Fact]
        public void TheTraceAppendsToItsFile()
        {
            // Clearing the instance makes the next Trace build a new one, which appends to
            // OutputFileName; the test expects a ']' right before the message text.
            RallarexTrace.m_Instance = null;
            string file = RallarexTrace.OutputFileName;
            RallarexTrace.Trace("first");
            RallarexTrace.Trace(RallarexTrace.LEVEL_ERROR, "second line of the trace");
            Assert.Contains("]second line of the trace", File.ReadAllText(file));
        }

        [Fact]
        public void AssemblySettingsReadTheAssemblysConfigFileInTheCurrentFolder()
        {
            string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName;
            string previous = Directory.GetCurrentDirectory();
            Assembly asm = typeof(AssemblySettings).Assembly;
            // The settings file must be named after the assembly's file plus ".config" and sit in
            // the current directory, so the test moves into the temporary folder, and the finally
            // block restores the old directory even if an assertion fails.
            File.WriteAllText(Path.Combine(dir, Path.GetFileName(asm.Location) + ".config"),
                "<configuration><assemblySettings><add key=\"ApplicationName\" value=\"Tester\" /></assemblySettings></configuration>");
            try
            {
                Directory.SetCurrentDirectory(dir);
                AssemblySettings settings = new AssemblySettings(asm);
                Assert.Equal("Tester", settings["ApplicationName"]);
                // A missing key reads as an empty string, not null.
                Assert.Equal(string.Empty, settings["Missing"]);
            }
            finally
            {
                Directory.SetCurrentDirectory(previous);
            }
        }
    }
}
