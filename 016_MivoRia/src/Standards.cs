/*
 * Keeps the standards settings and the list of downloaded standards in static fields, and saves
 * them to an XML file in the standards folder. LoadStandardsXML clears the list, then reads the
 * file if it exists, setting the default fields and rebuilding the list from its entries.
 * WriteStandardsXML writes the same fields back by nesting WriteStandardsSettings, then
 * WriteStandardsList and WriteStandards, inside one root element. The static fields are the only
 * state the two share, so a field changed in memory is saved by the next write, and a load
 * replaces only the settings that appear in the file. StateNameFromAbbrev separately turns a
 * two-letter code into a display name.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Windows.Forms;

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace MivoRia
{
	/// <summary>
	/// StandardModule marks the class as a Visual Basic module, so all its members are static and
	/// are reached through the class name.
	/// </summary>
	[StandardModule]
	public sealed class Standards
	{
		
		/// <summary>
		/// The path is the folder plus a file name with no extension, and it is computed once when
		/// the class is first used, so a later change to Common.g_StandardsPath does not move it.
		/// </summary>
		internal static string g_StandardsConfigFile = Common.g_StandardsPath + @"\Standards";
		/// <summary>
		/// These four defaults stay empty until LoadStandardsXML finds the matching setting
		/// elements, and WriteStandardsSettings writes them back unchanged.
		/// </summary>
		internal static string g_DefaultStandardState = "";
		internal static string g_DefaultStandardTopic = "";
		internal static string g_DefaultStandardSubject = "";
		internal static string g_DefaultStandardGrade = "";
		/// <summary>
		/// The two flags keep these starting values unless the file holds promptforupdate or
		/// autoupdate elements.
		/// </summary>
		internal static bool g_PromptForStandardUpdate = true;
		internal static bool g_AutomaticallyUpdateStandards = false;
		/// <summary>
		/// LoadStandardsXML clears and refills this list, and WriteStandards saves it in list
		/// order; nothing checks for repeated state codes, so two entries may share a code.
		/// </summary>
		internal static List<Standard> g_DownloadedStandards = new List<Standard>();
	
		/// <summary>
		/// One record per downloaded standard, pairing a state code with the date it was last
		/// updated; each instance becomes one standard element in the file.
		/// </summary>
		public class Standard
		{
			private string sStateCode;
			private DateTime dUpdateDate;
			
			public Standard()
			{
			}
			
			public string StateCode
			{
                get { return sStateCode; }
                set { sStateCode = value; }
            }
			
			public DateTime UpdateDate
			{
                get { return dUpdateDate; }
                set { dUpdateDate = value; }
            }
		}

		
		public static void LoadStandardsXML()
		{
			// The list is cleared before the existence checks, so a missing folder or file leaves
			// it empty while the settings fields keep their current values; malformed XML makes
			// LoadXml throw after the clear.
			g_DownloadedStandards.Clear();
			if (System.IO.Directory.Exists(Common.g_StandardsPath) && System.IO.File.Exists(g_StandardsConfigFile))
			{
				string sxml = System.IO.File.ReadAllText(g_StandardsConfigFile);
				var xDoc = new XmlDocument();
				// With no resolver, loading does not fetch any external resource that the document
				// refers to.
				xDoc.XmlResolver = null;
				xDoc.LoadXml(sxml);
				// Exactly one standards element is required; with none, or with more than one, the
				// whole file is skipped.
				if (xDoc.GetElementsByTagName("standards").Count == 1)
				{
					var xmlNode = xDoc.GetElementsByTagName("standards")[0];
					if (Operators.CompareString(xmlNode.Name, "standards", false) == 0)
					{
						// Other child names, including comment and whitespace nodes, fall through
						// unused; sections may come in any order or repeat, and a later settings
						// section overrides earlier values while a later list appends more
						// entries.
						foreach (XmlNode xnSection in xmlNode.ChildNodes)
						{
							string sectionName = xnSection.Name;
							if (Operators.CompareString(sectionName, "settings", false) == 0)
							{
								foreach (XmlNode xnSetting in xnSection.ChildNodes)
								{
									string settingName = xnSetting.Name;
									// The comparisons are binary and so case-sensitive; for
									// example, an element named DefaultState is ignored.
									if (Operators.CompareString(settingName, "defaultstate", false) == 0)
									{
										g_DefaultStandardState = xnSetting.InnerText;
									}
									else if (Operators.CompareString(settingName, "defaulttopic", false) == 0)
									{
										g_DefaultStandardTopic = xnSetting.InnerText;
									}
									else if (Operators.CompareString(settingName, "defaultsubject", false) == 0)
									{
										g_DefaultStandardSubject = xnSetting.InnerText;
									}
									else if (Operators.CompareString(settingName, "defaultgrade", false) == 0)
									{
										g_DefaultStandardGrade = xnSetting.InnerText;
									}
									else if (Operators.CompareString(settingName, "promptforupdate", false) == 0)
									{
										// ToBoolean accepts the "True"/"False" text written by
										// WriteStandardsSettings, and also numeric strings; any other text
										// throws and stops the load.
										g_PromptForStandardUpdate = Conversions.ToBoolean(xnSetting.InnerText);
									}
									else if (Operators.CompareString(settingName, "autoupdate", false) == 0)
									{
										g_AutomaticallyUpdateStandards = Conversions.ToBoolean(xnSetting.InnerText);
									}
								}
							}
							else if (Operators.CompareString(sectionName, "standardslist", false) == 0)
							{
								foreach (XmlNode xnEntry in xnSection.ChildNodes)
								{
									string entryName = xnEntry.Name;
									if (Operators.CompareString(entryName, "standard", false) == 0)
									{
										Standard standard = new Standard();
										// With no statecode attribute the indexer returns null and
										// reading Value throws outside the try, which ends the
										// load with the list only partly filled.
										standard.StateCode = xnEntry.Attributes["statecode"].Value;
										try
										{
											// Conversions.ToDate parses with the current culture,
											// and WriteStandards writes with Conversions.ToString, so a
											// file written under one regional date format may fail
											// to parse under another and fall back to the default
											// below.
											standard.UpdateDate = Conversions.ToDate(xnEntry.Attributes["updatedate"].Value);
										}
										catch (Exception ex)
										{
											// The error is recorded in the Visual Basic Err state
											// and then cleared on the next line, so no error stays
											// set once the fallback has been applied.
											ProjectData.SetProjectError(ex);
											// A missing updatedate attribute also lands here,
											// because the resulting exception is caught, so the
											// entry is still added with this fixed date.
											standard.UpdateDate = new DateTime(2001, 1, 1);
											ProjectData.ClearProjectError();
										}
										g_DownloadedStandards.Add(standard);
									}
								}
							}
						}
					}
				}
			}
		}

		public static void WriteStandardsXML()
		{
			// The whole document is built in memory and written to disk in one call at the end, so
			// a failure while building leaves the existing file untouched.
			MemoryStream memoryStream = new MemoryStream();
			XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
			xmlWriterSettings.Indent = true;
			xmlWriterSettings.IndentChars = Strings.Space(4);
			xmlWriterSettings.Encoding = System.Text.Encoding.UTF8;
			XmlWriter xmlWriter = XmlWriter.Create(memoryStream, xmlWriterSettings);
			xmlWriter.WriteStartDocument();
			xmlWriter.WriteStartElement("standards");
			Standards.WriteStandardsSettings(ref xmlWriter);
			Standards.WriteStandardsList(ref xmlWriter, ref Standards.g_DownloadedStandards);
			xmlWriter.WriteEndElement();
			xmlWriter.WriteEndDocument();
			// The writer buffers its output, so without this flush the stream would lack the last
			// part of the document when it is copied out.
			xmlWriter.Flush();
			// The length works out to Position minus one plus one, which is the number of bytes
			// written; for example, 500 bytes give a 500-byte array, and the checked cast throws
			// if the count exceeds int.MaxValue.
			byte[] array = new byte[checked((int)(unchecked(memoryStream.Position - 1L)) + 1)];
			// The stream is rewound because writing left it at the end, where Read would return
			// nothing.
			memoryStream.Position = 0L;
			memoryStream.Read(array, 0, array.Length);
			// WriteAllBytes creates or overwrites the file, but unlike the load it does not check
			// that the standards folder exists, and a missing folder makes it throw.
			System.IO.File.WriteAllBytes(Standards.g_StandardsConfigFile, array);
		}

		/// <summary>
		/// Lower-cases the input before comparing, so "TX" and "tx" both return "Texas"; a null
		/// argument throws on ToLower, and the lowering uses the current culture.
		/// </summary>
		public static string StateNameFromAbbrev(string abbrev)
		{
			string result;
			string code = abbrev.ToLower();
			if (Operators.CompareString(code, "cc", false) == 0)
			{
				result = "Common Core";
			}
			else if (Operators.CompareString(code, "al", false) == 0)
			{
				result = "Alabama";
			}
			else if (Operators.CompareString(code, "ak", false) == 0)
			{
				result = "Alaska";
			}
			else if (Operators.CompareString(code, "az", false) == 0)
			{
				result = "Arizona";
			}
			else if (Operators.CompareString(code, "ar", false) == 0)
			{
				result = "Arkansas";
			}
			else if (Operators.CompareString(code, "ca", false) == 0)
			{
				result = "California";
			}
			else if (Operators.CompareString(code, "co", false) == 0)
			{
				result = "Colorado";
			}
			else if (Operators.CompareString(code, "ct", false) == 0)
			{
				result = "Connecticut";
			}
			else if (Operators.CompareString(code, "de", false) == 0)
			{
				result = "Delaware";
			}
			else if (Operators.CompareString(code, "dc", false) == 0)
			{
				result = "District of Columbia";
			}
			else if (Operators.CompareString(code, "fl", false) == 0)
			{
				result = "Florida";
			}
			else if (Operators.CompareString(code, "ga", false) == 0)
			{
				result = "Georgia";
			}
			else if (Operators.CompareString(code, "hi", false) == 0)
			{
				result = "Hawaii";
			}
			else if (Operators.CompareString(code, "id", false) == 0)
			{
				result = "Idaho";
			}
			else if (Operators.CompareString(code, "il", false) == 0)
			{
				result = "Illinois";
			}
			else if (Operators.CompareString(code, "in", false) == 0)
			{
				result = "Indiana";
			}
			else if (Operators.CompareString(code, "ia", false) == 0)
			{
				result = "Iowa";
			}
			else if (Operators.CompareString(code, "ks", false) == 0)
			{
				result = "Kansas";
			}
			else if (Operators.CompareString(code, "ky", false) == 0)
			{
				result = "Kentucky";
			}
			else if (Operators.CompareString(code, "la", false) == 0)
			{
				result = "Louisiana";
			}
			else if (Operators.CompareString(code, "me", false) == 0)
			{
				result = "Maine";
			}
			else if (Operators.CompareString(code, "md", false) == 0)
			{
				result = "Maryland";
			}
			else if (Operators.CompareString(code, "ma", false) == 0)
			{
				result = "Massachusetts";
			}
			else if (Operators.CompareString(code, "mi", false) == 0)
			{
				result = "Michigan";
			}
			else if (Operators.CompareString(code, "mn", false) == 0)
			{
				result = "Minnesota";
			}
			else if (Operators.CompareString(code, "ms", false) == 0)
			{
				result = "Mississippi";
			}
			else if (Operators.CompareString(code, "mo", false) == 0)
			{
				result = "Missouri";
			}
			else if (Operators.CompareString(code, "mt", false) == 0)
			{
				result = "Montana";
			}
			else if (Operators.CompareString(code, "ne", false) == 0)
			{
				result = "Nebraska";
			}
			else if (Operators.CompareString(code, "nv", false) == 0)
			{
				result = "Nevada";
			}
			else if (Operators.CompareString(code, "nh", false) == 0)
			{
				result = "New Hampshire";
			}
			else if (Operators.CompareString(code, "nj", false) == 0)
			{
				result = "New Jersey";
			}
			else if (Operators.CompareString(code, "nm", false) == 0)
			{
				result = "New Mexico";
			}
			else if (Operators.CompareString(code, "ny", false) == 0)
			{
				result = "New York";
			}
			else if (Operators.CompareString(code, "nc", false) == 0)
			{
				result = "North Carolina";
			}
			else if (Operators.CompareString(code, "nd", false) == 0)
			{
				result = "North Dakota";
			}
			else if (Operators.CompareString(code, "oh", false) == 0)
			{
				result = "Ohio";
			}
			else if (Operators.CompareString(code, "ok", false) == 0)
			{
				result = "Oklahoma";
			}
			else if (Operators.CompareString(code, "or", false) == 0)
			{
				result = "Oregon";
			}
			else if (Operators.CompareString(code, "pa", false) == 0)
			{
				result = "Pennsylvania";
			}
			else if (Operators.CompareString(code, "pr", false) == 0)
			{
				result = "Puerto Rico";
			}
			else if (Operators.CompareString(code, "ri", false) == 0)
			{
				result = "Rhode Island";
			}
			else if (Operators.CompareString(code, "sc", false) == 0)
			{
				result = "South Carolina";
			}
			else if (Operators.CompareString(code, "sd", false) == 0)
			{
				result = "South Dakota";
			}
			else if (Operators.CompareString(code, "tn", false) == 0)
			{
				result = "Tennessee";
			}
			else if (Operators.CompareString(code, "tx", false) == 0)
			{
				result = "Texas";
			}
			else if (Operators.CompareString(code, "ut", false) == 0)
			{
				result = "Utah";
			}
			else if (Operators.CompareString(code, "vt", false) == 0)
			{
				result = "Vermont";
			}
			else if (Operators.CompareString(code, "va", false) == 0)
			{
				result = "Virginia";
			}
			else if (Operators.CompareString(code, "wa", false) == 0)
			{
				result = "Washington";
			}
			else if (Operators.CompareString(code, "wv", false) == 0)
			{
				result = "West Virginia";
			}
			else if (Operators.CompareString(code, "wi", false) == 0)
			{
				result = "Wisconsin";
			}
			else if (Operators.CompareString(code, "wy", false) == 0)
			{
				result = "Wyoming";
			}
			else if (Operators.CompareString(code, "au", false) == 0)
			{
				result = "Australia";
			}
			else if (Operators.CompareString(code, "cn", false) == 0)
			{
				result = "Canada";
			}
			else if (Operators.CompareString(code, "ie", false) == 0)
			{
				result = "Ireland";
			}
			else if (Operators.CompareString(code, "uk", false) == 0)
			{
				result = "United Kingdom";
			}
			else
			{
				// An unknown code gives an empty string rather than an exception, so callers can
				// test for it.
				result = "";
			}
			return result;
		}

		/// <summary>
		/// Writes the six setting elements in a fixed order; the booleans become "True" or "False",
		/// which the ToBoolean calls in LoadStandardsXML read back.
		/// </summary>
		private static void WriteStandardsSettings(ref XmlWriter xWriter)
		{
			xWriter.WriteStartElement("settings");
			xWriter.WriteElementString("defaultstate", g_DefaultStandardState);
			xWriter.WriteElementString("defaulttopic", g_DefaultStandardTopic);
			xWriter.WriteElementString("defaultsubject", g_DefaultStandardSubject);
			xWriter.WriteElementString("defaultgrade", g_DefaultStandardGrade);
			xWriter.WriteElementString("promptforupdate", Conversions.ToString(g_PromptForStandardUpdate));
			xWriter.WriteElementString("autoupdate", Conversions.ToString(g_AutomaticallyUpdateStandards));
			xWriter.WriteEndElement();
		}

		/// <summary>
		/// Wraps the entries in the standardslist element, which is the section name
		/// LoadStandardsXML searches for.
		/// </summary>
		private static void WriteStandardsList(ref XmlWriter xWriter, ref List<Standard> StandardsList)
		{
			xWriter.WriteStartElement("standardslist");
			Standards.WriteStandards(ref xWriter, ref StandardsList);
			xWriter.WriteEndElement();
		}

		/// <summary>
		/// Each entry becomes an empty standard element carrying only the statecode and updatedate
		/// attributes that LoadStandardsXML reads.
		/// </summary>
		private static void WriteStandards(ref XmlWriter xWriter, ref List<Standard> StandardsList)
		{
			// Changing the list while this loop runs makes MoveNext throw
			// InvalidOperationException, so callers must not edit g_DownloadedStandards during a
			// write.
			using (List<Standard>.Enumerator enumerator = StandardsList.GetEnumerator())
			{
				while (enumerator.MoveNext())
				{
					Standard current = enumerator.Current;
					xWriter.WriteStartElement("standard");
					xWriter.WriteAttributeString("statecode", current.StateCode);
					xWriter.WriteAttributeString("updatedate", Conversions.ToString(current.UpdateDate));
					xWriter.WriteEndElement();
				}
			}
		}
	}
}
