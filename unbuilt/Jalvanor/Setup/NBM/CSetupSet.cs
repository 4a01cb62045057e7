/*
 * Stores arrays of device setups in an XML file and reads them back. SaveSetups chooses the root
 * element and the DeviceType text from the array's runtime type and adds the firmware version. It
 * writes one Setup element per entry, whose SUAssign attribute records the assignment; only
 * available setups add their own content through SaveToXML. LoadSetups checks the same two root
 * attributes, builds the setup class that matches DeviceType for each Setup element, and lets
 * available ones read themselves with the file's firmware version. Loading reports failures by a
 * trace and a null result, while saving traces and rethrows.
 */
#region Using directives

using System;
using System.IO;
using System.Xml;
using System.Windows.Forms;
using System.Collections;
using System.Diagnostics;
using Jalvanor.Constants.NBM;

#endregion

namespace Jalvanor.Setup.NBM
{
    public static class CSetupSet
    {
        /// <summary>
        /// used to insert product name into setup file path
        /// </summary>
        /// <param name="Path">initial path</param>
        /// <param name="PN">product name</param>
        /// <returns></returns>
        public static string InsertProductNameInPath(string Path, string PN)
        {
            // Prefixes the file name with PN unless it already starts with it. For example,
            // C:\data\setups.xml with PN NBM-550_ gives C:\data\NBM-550_setups.xml, and a second
            // call leaves that path unchanged.
            try
            {
                string strDir = System.IO.Path.GetDirectoryName(Path);
                string strFile = System.IO.Path.GetFileName(Path);
                if(!strFile.StartsWith(PN))
                    strFile = PN + strFile;

                return System.IO.Path.Combine(strDir, strFile);
            }
            catch
            {
                // Any exception from the path calls or from StartsWith returns the input path as
                // given.
                return Path;
            }
        }

        /// <summary>
        /// saves setups to an xml file
        /// </summary>
        /// <param name="Path">path of output file</param>
        /// <param name="Setups">root object with setups</param>
        public static void SaveSetups(string Path, CSetup[] Setups, Version FirmwareVersion)
        {
            if (Setups == null)
            {
                Trace.WriteLine("0072");
                Trace.Flush();
                return;
            }
            // check what type of setups is entered
            if (Setups.GetType() != typeof(CSetup550[]) && Setups.GetType() != typeof(CSetup520[]) && Setups.GetType() != typeof(CSetupNardalert[]))
            {
                // The check compares exact runtime types, so a CSetup[] array holding CSetup550
                // objects is refused here without an exception. Arrays returned by LoadSetups have
                // the concrete types and pass.
                Trace.WriteLine("0073");
                Trace.Flush();
                return;
            }
            // create document
			try
			{
                XmlDocument doc = new XmlDocument();
                XmlAttribute Attribute;
                if (Setups.GetType() == typeof(CSetup550[]))
                {
                    // for 550: create new document with root nodes
                    doc.LoadXml("<?xml version='1.0' encoding='UTF-8'?> <NBM_Setups/>");

                    // add device type attribute
                    Attribute = doc.CreateAttribute("DeviceType");
                    Attribute.Value = "NBM-550";
                }
                else if (Setups.GetType() == typeof(CSetupNardalert[]))
                {
                    // for Nardalert: create new document with root nodes
                    doc.LoadXml("<?xml version='1.0' encoding='UTF-8'?> <NS3_Setups/>");

                    // add device type attribute
                    Attribute = doc.CreateAttribute("DeviceType");
                    Attribute.Value = "Nardalert S3";
                }
                else
                {
                    // The 520 shares the NBM_Setups root with the 550; only the DeviceType
                    // attribute tells them apart when loading.
                    doc.LoadXml("<?xml version='1.0' encoding='UTF-8'?> <NBM_Setups/>");

                    // add device type attribute
                    Attribute = doc.CreateAttribute("DeviceType");
                    Attribute.Value = "NBM-520";
                }
                doc.DocumentElement.Attributes.Append(Attribute);

                // add firmware version string
                Attribute = doc.CreateAttribute("FirmwareVersion");
                // Three components are written. Version.ToString(3) throws when the version has
                // fewer, and that exception lands in the catch below and is rethrown.
                Attribute.Value = FirmwareVersion.ToString(3);
                doc.DocumentElement.Attributes.Append(Attribute);

                // add the setups as XML
                XmlElement SetupNode;
                foreach (CSetup Setup in Setups)
                {
                    SetupNode = doc.CreateElement("Setup");

                    Attribute = doc.CreateAttribute("SUAssign");
                    Attribute.Value = Setup.SetupAssignment.ToString();
                    SetupNode.Attributes.Append(Attribute);
                    // Entries that are not available keep only their SUAssign attribute, so every
                    // position in the array still gets a Setup element.
                    if(Setup.SetupAssignment == teNBM.SU_available)
                        Setup.SaveToXML(doc, SetupNode);
                    doc.DocumentElement.AppendChild(SetupNode);
                }
				
				//
				// save the setups on disk
				//
				doc.Save(Path);

               
			}
			catch(Exception Excep)
			{
                Trace.WriteLine("0074\t" + Excep.GetType().ToString());
                Trace.Flush();

                // After the exception type is traced, the exception is passed on to the caller.
                throw;
			}
		}

        /// <summary>
        /// loads setups from xml file
        /// </summary>
        /// <param name="Path">input path</param>
        /// <param name="FirmwareVersion">output as taken from file</param>
        /// <returns>setup data including setup assignment flags</returns>
        public static CSetup[] LoadSetups(string Path, out Version FirmwareVersion)
        {
            XmlDocument doc = new XmlDocument();
            // With no resolver, external resources referenced by the file are not fetched while
            // loading.
            doc.XmlResolver = null;
            XmlNode NamedItem;
            XmlNodeList SetupNodes;
            string strValue;
            string strDeviceType;
            teNBM eSUAssign;
            Version FirmwareVersionSetups;
            ArrayList SetupList = new ArrayList();

            // The caller gets 0.1 unless the firmware attribute is parsed. An exception after that
            // point returns null but leaves the file's version in the out parameter.
            FirmwareVersion = new Version(0,1);

            try
            {
                doc.Load(Path);

                NamedItem = doc.DocumentElement.Attributes.GetNamedItem("DeviceType");
                if (NamedItem == null)
                {
                    Trace.WriteLine("0075");
                    Trace.Flush();
                    return null;
                }
                strDeviceType = NamedItem.Value.Trim();

                // check device
                if (strDeviceType != "NBM-550" && strDeviceType != "Nardalert S3" && strDeviceType != "NBM-520")
                {
                    Trace.WriteLine("0076");
                    Trace.Flush();
                    return null;
                }

                NamedItem = doc.DocumentElement.Attributes.GetNamedItem("FirmwareVersion");
                if (NamedItem == null)
                {
                    Trace.WriteLine("0077");
                    Trace.Flush();
                    return null;
                }
                strValue = NamedItem.Value.Trim();
                // SaveSetups writes three components, so 1.2.3 becomes 1.2.3.0. A value that
                // already has four components would give five, which Version rejects, and the load
                // returns null.
                strValue = strValue + ".0"; // for convert
                FirmwareVersionSetups = new Version(strValue);

                // Only direct Setup children of the root are read.
                SetupNodes = doc.DocumentElement.SelectNodes("./Setup");

                //
                // return param
                //
                FirmwareVersion = FirmwareVersionSetups;

                CSetup Setup;
                foreach (XmlNode Node in SetupNodes)
                {
                    NamedItem = Node.Attributes.GetNamedItem("SUAssign");
                    if (NamedItem != null)
                    {
                        strValue = NamedItem.Value.Trim();
                        // Enum.Parse throws on unknown text, which fails the whole load. Any
                        // parsed value other than SU_available is stored as SU_occupied.
                        eSUAssign = (teNBM)Enum.Parse(typeof(teNBM), strValue);

                        if (strDeviceType == "NBM-550")
                        {
                            Setup = new CSetup550();
                        }
                        else if (strDeviceType == "Nardalert S3")
                        {
                            Setup = new CSetupNardalert();
                        }
                        else
                        {
                            Setup = new CSetup520();
                        }

                        // Only available setups read their content, and they are passed the
                        // version taken from the file.
                        if (eSUAssign == teNBM.SU_available)
                        {
                            Setup.SetupAssignment = teNBM.SU_available;
                            Setup.LoadFromXML(Node, FirmwareVersionSetups);
                        }
                        else
                        {
                            Setup.SetupAssignment = teNBM.SU_occupied;
                        }

                        // Setup elements without SUAssign are skipped, so the result can have
                        // fewer entries than the file has Setup elements.
                        SetupList.Add(Setup);
                    }
                }

                // ToArray with the element type builds an array of the concrete class, which is
                // the exact type SaveSetups accepts.
                if (strDeviceType == "NBM-550")
                {
                    return (CSetup550[])SetupList.ToArray(typeof(CSetup550));
                }
                else if (strDeviceType == "Nardalert S3")
                {
                    return (CSetupNardalert[])SetupList.ToArray(typeof(CSetupNardalert));
                }
                else
                {
                    return (CSetup520[])SetupList.ToArray(typeof(CSetup520));
                }
            }
            catch (Exception Excep)
            {
                Trace.WriteLine("0078\t" + Excep.GetType().ToString());
                Trace.Flush();
                return null;
            }
        }
	} // end CSetupSet
} // end namespace
