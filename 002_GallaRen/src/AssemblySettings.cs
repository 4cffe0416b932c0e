/*
 * Loads key/value settings for an assembly from an XML file named after it, and supplies a
 * certificate policy for HTTPS calls. GetConfig finds the file, parses its first assemblySettings
 * element into a dictionary, and returns null if anything fails. An AssemblySettings instance
 * keeps that dictionary, and its indexer turns every miss into an empty string.
 */
using System;
using System.Collections;
using System.IO;
using System.Net;
using System.Reflection;
using System.Security.Cryptography.X509Certificates;
using System.Web.Services.Protocols;
using System.Xml;
using System.Runtime.InteropServices;
using System.Configuration;

namespace GallaRen
{
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[ComVisible(true)]
	[GuidAttribute("43A06A6F-2127-435a-B0FA-A4FDD94B062E")]
	public class AssemblySettings
	{
		#region Private Members

			/// <summary>
			/// Null when the file is missing, unreadable or has no assemblySettings element; the
			/// indexer copes with that.
			/// </summary>
			private IDictionary settings;

		#endregion //-- Private Members

		#region Constructors

			/// <summary>
			/// Reads the settings of the assembly whose code calls this constructor.
			/// </summary>
			public AssemblySettings() : this(Assembly.GetCallingAssembly())
			{
			}

			public AssemblySettings(Assembly asm)
			{
				settings = GetConfig(asm);
			}

		#endregion //-- Constructors

		#region Indexers

			public string this[string key]
			{
				get
				{
					string value = null;

					if(settings != null)
						value = settings[key] as string;

					if(value != null)
						return value;

					return string.Empty;
				}
			}

		#endregion //-- Indexers

		#region Public Methods

			public static IDictionary GetConfig()
			{
				try
				{
					return GetConfig(Assembly.GetCallingAssembly());
				}
				catch (Exception exc)
				{
                    RallarexTrace.Trace(RallarexTrace.LEVEL_ERROR, exc.ToString());
				}

				return null;
			}

			/// <summary>
			/// The file is looked for in the current directory, not beside the assembly: an
			/// assembly Lib.dll is read from Lib.dll.config there. Errors are traced and give null.
			/// </summary>
			public static IDictionary GetConfig(Assembly asm)
			{
				string fileName = String.Empty;

				try
				{
					fileName = Path.Combine(Directory.GetCurrentDirectory(), Path.GetFileName(asm.Location) + ".config");

					XmlDocument doc = new XmlDocument();
					doc.XmlResolver = null;
					using (XmlTextReader reader = new XmlTextReader(fileName))
					{
						reader.DtdProcessing = DtdProcessing.Ignore;
						reader.XmlResolver = null;
						doc.Load(reader);
					}
						
					XmlNodeList nodeList = doc.GetElementsByTagName("assemblySettings");

					foreach(XmlNode node in nodeList)
					{
						if(node.LocalName == "assemblySettings")
						{
							DictionarySectionHandler sectionhandler = new DictionarySectionHandler();
							// DictionarySectionHandler reads the element's add entries as
							// key/value pairs; only the first matching element is used.
							return  sectionhandler.Create(null, null, node) as IDictionary;
						}
					}
				}
				catch (Exception exc)
				{
					RallarexTrace.Trace(RallarexTrace.LEVEL_ERROR, exc.ToString());
				}

				return null;
			}

		#endregion //-- Public Methods
	}

	[ClassInterface(ClassInterfaceType.AutoDual)]
	[ComVisible(true)]
	[GuidAttribute("54AD0A89-3211-4c26-ACC6-F9FD55530D3C")]
	public class CSCertificatePolicy : ICertificatePolicy
	{

		public CSCertificatePolicy()
		{
		}

		public bool CheckValidationResult(ServicePoint srvPoint, X509Certificate certificate, WebRequest request, int certificateProblem)
		{
			// Accepts a server certificate only when the platform reported no problem with it,
			// that is code 0.
			return certificateProblem == 0;
		}
	}
}
