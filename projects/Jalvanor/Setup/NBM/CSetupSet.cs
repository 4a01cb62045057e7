/*
 * Saves device setups to an XML file and loads them back, plus a helper that prefixes file names
 * with a product name. The root element carries DeviceType and FirmwareVersion attributes and
 * holds one Setup child per array entry, each with an SUAssign attribute. Only setups assigned ON
 * write or read their own content; the rest round-trip as bare elements that load back as OFF. The
 * firmware version is written with three components and read back with ".0" appended, giving four.
 */
using System;

namespace Jalvanor.Setup.NBM
{
    public static class CSetupSet
    {

        /// <summary>
        /// Every setup filename has to begin with the selected product name
        /// </summary>
        public static string InsertProductNameInPath(string Path, string PN)
        {
            string strPath, strFile;
            try
            {
                // Example: Path "C:\dir\a.xml" with PN "X" gives "C:\dir\Xa.xml", while
                // "C:\dir\Xa.xml" comes back unchanged. A root path makes GetDirectoryName return
                // null and Combine throw; a null PN makes StartsWith throw. Both cases fall to the
                // catch and return Path unaltered.
                strPath = System.IO.Path.GetDirectoryName(Path);
                strFile = System.IO.Path.GetFileName(Path);
                if (!strFile.StartsWith(PN))
                    strFile = PN + strFile;
                return System.IO.Path.Combine(strPath, strFile);
            }
            catch
            {
                return Path;
            }
        }
        
        
        public static void SaveSetups(string Path, CSetup[] Setups, bool fDevice510, 
            Version FirmwareVersion)
        {
            if (Setups == null)
            {
                System.Diagnostics.Trace.WriteLine("0072");
                System.Diagnostics.Trace.Flush();
                return;
            }
                            
            // The check compares exact runtime array types, so a CSetup[] filled with CSetup550
            // objects is still rejected. Like the null case, it only traces a code and returns
            // without writing anything.
            if (Setups.GetType() != typeof(CSetup550[]) && Setups.GetType() != typeof(CSetup520[]))
            {
                System.Diagnostics.Trace.WriteLine("0073");
                System.Diagnostics.Trace.Flush();
                return;
            }

            try
            {
                System.Xml.XmlDocument XMLDocComplete = new System.Xml.XmlDocument();
                System.Xml.XmlElement XMLElement;
                System.Xml.XmlAttribute XMLAttribute;

                XMLDocComplete.LoadXml("<?xml version='1.0' encoding='UTF-8'?> <NBM_Setups/>");

                XMLAttribute = XMLDocComplete.CreateAttribute("DeviceType");
                // For NBM-550 the write position depends on the firmware version. For the 520
                // array it is fixed, and fDevice510 changes only the DeviceType label.
                CSetup550Version.teReadWritePos pos;
                if (Setups.GetType() == typeof(CSetup550[]))
                {
                    XMLAttribute.Value = "NBM-550";
                    CSetup550Version Version = new CSetup550Version();
                    Version.GetReadVersionForSetup(FirmwareVersion, out pos);
                }
                else
                {
                    if (!fDevice510)
                        XMLAttribute.Value = "NBM-520";
                    else
                        XMLAttribute.Value = "NIM-510";
                    pos = CSetup550Version.teReadWritePos.eREAD_WRITE_DATA;
                }
                
                XMLDocComplete.DocumentElement.Attributes.Append(XMLAttribute);

                XMLAttribute = XMLDocComplete.CreateAttribute("FirmwareVersion");
                // ToString(3) writes major.minor.build, e.g. "2.1.5". A Version built with only
                // two components makes it throw, and the catch below rethrows that.
                XMLAttribute.Value = FirmwareVersion.ToString(3);
                XMLDocComplete.DocumentElement.Attributes.Append(XMLAttribute);

                CSetup Setup;
                for (int i = 0; i < Setups.Length; i++)
                {
                    Setup = Setups[i];

                    XMLElement = XMLDocComplete.CreateElement("Setup");
                    XMLAttribute = XMLDocComplete.CreateAttribute("SUAssign");
                    XMLAttribute.Value = Setup.SetupAssignment.ToString();
                    XMLElement.Attributes.Append(XMLAttribute);

                    // Setups that are not ON keep only the SUAssign attribute, matching
                    // LoadSetups, which skips LoadFromXML for them.
                    if (Setup.SetupAssignment == Jalvanor.Constants.NBM.teNBM.ON)
                        Setup.SaveToXML(XMLDocComplete, XMLElement, pos);

                    XMLDocComplete.DocumentElement.AppendChild(XMLElement);
                }

                XMLDocComplete.Save(Path);
            }
            catch (Exception e)
            {
                // Unlike LoadSetups, save failures are traced and then rethrown to the caller.
                System.Diagnostics.Trace.WriteLine("0074\t" + e.GetType().ToString());
                System.Diagnostics.Trace.Flush();
                throw;
            }
        }

        public static CSetup[] LoadSetups(string Path, out Version FirmwareVersion, out string strDeviceType)
        {
            System.Xml.XmlDocument XMLDoc = new System.Xml.XmlDocument();
            // With no resolver, external resources such as DTDs referenced by the file are not
            // fetched during Load.
            XMLDoc.XmlResolver = null;
            System.Xml.XmlNode XMLNode;
            string strTmp;
            Version Version;
            System.Collections.ArrayList SetupList = new System.Collections.ArrayList();
            
            // Both out values are set before the try so every return path has them assigned. On a
            // failed load the caller may see "" or an already-read device type, and version 0.1
            // until the file's version has been parsed.
            strDeviceType = "";
            FirmwareVersion = new Version(0, 1);

            try
            {
                XMLDoc.Load(Path);

                XMLNode = XMLDoc.DocumentElement.Attributes.GetNamedItem("DeviceType");
                if (XMLNode == null)
                {
                    System.Diagnostics.Trace.WriteLine("0075");
                    System.Diagnostics.Trace.Flush();
                    return null;
                }

                strDeviceType = XMLNode.Value.Trim();
                if (strDeviceType != "NBM-550" && strDeviceType != "NBM-520" && strDeviceType != "NIM-510")
                {
                    System.Diagnostics.Trace.WriteLine("0076");
                    System.Diagnostics.Trace.Flush();
                    return null;
                }

                XMLNode = XMLDoc.DocumentElement.Attributes.GetNamedItem("FirmwareVersion");
                if (XMLNode == null)
                {
                    System.Diagnostics.Trace.WriteLine("0077");
                    System.Diagnostics.Trace.Flush();
                    return null;
                }

                strTmp = XMLNode.Value.Trim();
                strTmp += ".0";
                Version = new Version(strTmp);

                // Only direct Setup children of the root are taken, in document order.
                System.Xml.XmlNodeList SetupListNode = XMLDoc.DocumentElement.SelectNodes("./Setup");

                FirmwareVersion = Version;

                CSetup Setup;
                Jalvanor.Constants.NBM.teNBM eSU_Assign;
                foreach (System.Xml.XmlNode XMLSetupNode in SetupListNode)
                {
                    XMLNode = XMLSetupNode.Attributes.GetNamedItem("SUAssign");
                    // Setup elements without SUAssign are dropped, so the result can be shorter
                    // than the element count. Enum.Parse is case-sensitive and throws on an
                    // unknown name, which fails the whole load.
                    if (XMLNode != null)
                    {
                        strTmp = XMLNode.Value.Trim();
                        eSU_Assign = (Jalvanor.Constants.NBM.teNBM)Enum.Parse(
                                                                    typeof(Jalvanor.Constants.NBM.teNBM),
                                                                    strTmp);
                        // Both NBM-520 and NIM-510 files load as CSetup520.
                        if (strDeviceType == "NBM-550")
                            Setup = (CSetup)new CSetup550();
                        else
                            Setup = (CSetup)new CSetup520();

                        if (eSU_Assign == Jalvanor.Constants.NBM.teNBM.ON)
                        {
                            Setup.SetupAssignment = Jalvanor.Constants.NBM.teNBM.ON;
                            Setup.LoadFromXML(XMLSetupNode, Version);
                        }
                        else
                        {
                            Setup.SetupAssignment = Jalvanor.Constants.NBM.teNBM.OFF;
                        }
                        SetupList.Add(Setup);
                    }
                }

                
                // ToArray(Type) yields a CSetup550[] or CSetup520[], so the result passes the
                // exact-type check in SaveSetups when saved again.
                if(strDeviceType == "NBM-550")
                        return (CSetup550[])SetupList.ToArray(typeof(CSetup550));
                else
                    return (CSetup520[])SetupList.ToArray(typeof(CSetup520));
                
            }
            catch (Exception e)
            {
                // Any exception, including XML parse errors, is traced and turned into a null
                // return.
                System.Diagnostics.Trace.WriteLine("0078\t" + e.GetType().ToString());
                System.Diagnostics.Trace.Flush();
                return null;
            }
        }
    }
}
