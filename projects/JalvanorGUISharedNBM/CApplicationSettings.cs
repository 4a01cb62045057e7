/*
 * Holds the program's settings as public static fields with defaults, and writes a named subset to
 * an XML file and reads it back. SaveSettings and LoadSettings walk the same name list,
 * m_aFieldNames, and find each public static field by reflection. Values are converted by field
 * type: strings as they are, numbers and bools as text, colours as ARGB integers, enums by member
 * name, and dock-window objects through their own ToString and FromString. Loading overwrites only
 * fields whose element is present and has text, so the rest keep their current values.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Xml;
using System.Windows.Forms;
using System.Reflection;
using Jalvanor.Constants.NBM;

namespace Jalvanor.NBM_TS
{
  public static class CApplicationSettings
  {
    #region Members

    /// <summary>
    /// Saved and loaded like the other listed fields, so a stored False replaces this default once
    /// LoadSettings has run.
    /// </summary>
    public static bool IsFirstProgramStart = true;

    public static string WindowState = "Normal";
    public static int WindowLocationX = 50;
    public static int WindowLocationY = 50;
    /// <summary>
    /// With no initializer, both start at 0 until LoadSettings reads a stored value.
    /// </summary>
    public static int WindowWidth;
    public static int WindowHeight;
 
    /// <summary>
    /// LoadSettings changes these objects in place through FromString instead of assigning the
    /// field. Each one must therefore already hold an instance before loading.
    /// </summary>
    public static CDockWindowSettings DockWindowIndex;
    public static CDockWindowSettings DockWindowViewOptions;
    public static CDockWindowSettings DockWindowMeasParams;
 
    /// <summary>
    /// These path fields start as null and get a value only when assigned or loaded from an element
    /// that has text.
    /// </summary>
    public static string DirectoryDatabase;
    public static string DirectoryExport;
    public static string DirectoryDeviceSetups;
    public static string DirectoryStandards;
    public static string GPSSitesPath;

    public static bool GPSDataSubDatasetsVisible = false;

    public static string Language = CSharedObjects.FallBackLanguage;
    public static string SelectedCOMPort = CSharedObjects.AutoScanString;
    public static string LastSuccessfulCOMPort = "COM1";
    public static string OpenedDatasetArchivePath = "C:\\xxx.yyy";
    public static string DateFormat = "MM/dd/yyyy";
    public static string TimeFormat = "hh:mm:ss tt";

    public static bool CheckTimeDeviation = true;
    /// <summary>
    /// This field is not in m_aFieldNames, so SaveSettings never writes it, LoadSettings never
    /// restores it, and it starts at 59 in every run.
    /// </summary>
    public static int AllowedTimeDeviation = 59;
    public static bool ConfirmTimeCorrection = true;

    /// <summary>
    /// An element with no text is skipped by LoadSettings, so in that case this field keeps its
    /// current value.
    /// </summary>
    public static string ExportDecimalSeparator = String.Empty;
    
    public enum teExportColumnSeparator
    {
      COMMA,
      SEMICOLON,
      TAB
    }
    
    /// <summary>
    /// Saved by member name, for example SEMICOLON, and parsed back with Enum.Parse.
    /// ExportColumnSeparator maps it to the actual character.
    /// </summary>
    public static teExportColumnSeparator eExportColumnSep = teExportColumnSeparator.SEMICOLON;
    public static bool ExportToOneFile = false;

    public static int StartWithTVC = 10;
    public static bool WarnCalibration = true;
    public static int WarnDaysBeforeCal = 30;

    public static string PathReportLogo = "Default Logo (Jalvanor Logo)";

    public static string GPSFormat = "DEGDEC";
    public static string GPSAltitudeUnit = "Meter";
    public static bool GPSSiteDataAutoFill = true;
    public static int GPSSiteAutoFillRadius = 300;

    public static bool PrintReportDeviceInfo = true;
    public static bool PrintReportCalDueDate = true;
    public static bool PrintReportLocation = true;
    public static bool PrintReportComment = true;
    public static bool PrintReportPictures = true;
    public static bool PrintReportTableValues = true;
    public static bool PrintReportGraphic = true;
    public static bool PrintReportMeasParams = true;
    /// <summary>
    /// The order numbers are stored as plain integers. Nothing in this class checks that they are
    /// distinct or lie within 1 to 5.
    /// </summary>
    public static int PrintReportInfoOrder = 1;
    public static int PrintReportTableValuesOrder = 2;
    public static int PrintReportGraphicOrder = 3;
    public static int PrintReportPicturesOrder = 4;
    public static int PrintReportMeasParamsOrder = 5;

    /// <summary>
    /// Colours are saved as the signed 32-bit value of ToArgb, alpha included, and rebuilt with
    /// FromArgb(int). A reloaded colour keeps its ARGB value but loses its known-colour name such
    /// as Red.
    /// </summary>
    public static Color LineColorTrace1 = Color.Red;
    public static Color LineColorTrace2 = Color.Black;
    public static Color LineColorTrace3 = Color.FromArgb( 0, 169, 236 );
    /// <summary>
    /// The two-argument FromArgb keeps the RGB of Blue and sets alpha to 115, so the marker line is
    /// semi-transparent. ColorCondIn and ColorCondOut use alpha 164 the same way.
    /// </summary>
    public static Color LineColorMarker = Color.FromArgb( 115, Color.Blue );
    public static Color LineColorLimit = Color.FromArgb( 204, 0, 204 );
    public static Color ColorCondIn = Color.FromArgb( 164, 0, 153, 0 );
    public static Color ColorCondOut = Color.FromArgb( 164, Color.Red );

    // Live measurement
    // ................
    public static long LiveMeasTimerStartDateTime = -8590265972885928145L;
    public static int LiveMeasTimerInterval = 60;
    public static int LiveMeasTimerDuration = 600;
    public static int LiveMeasHistoryTimeScale = 120;
    public static int LiveMeasAvgTime = 360;
    /// <summary>
    /// The teNBM fields are saved by member name and restored with Enum.Parse. If a stored name no
    /// longer matches a member, loading stops at that field.
    /// </summary>
    public static teNBM LiveMeasMeasView = teNBM.LIVEMEASVIEW_BB;
    public static teNBM LiveMeasResultType = teNBM.MEAS_TIME_AVG;
    public static teNBM LiveMeasFrequencyCorrection = teNBM.OFF;
    public static long LiveMeasFrequency = 300000000;
    public static int LiveMeasAutoZeroInterval = 900;
    public static teNBM LiveMeasUnit = teNBM.UNIT_V_PER_M;
    public static teNBM LiveMeasResultsFormat = teNBM.LIVEMEASDATA_RESULTS_FORMAT_LINEAR;
    public static teNBM LiveMeasEHProbeUse = teNBM.LIVEMEASDATA_EHPROBE_IN_USE;

    #endregion


    #region Properties

    /// <summary>
    /// The getter maps COMMA to ",", TAB to a tab and everything else to ";". The setter maps ","
    /// and a tab back, and turns any other string, such as "|" or null, into SEMICOLON. So reading
    /// the property after setting "|" returns ";".
    /// </summary>
    public static string ExportColumnSeparator
    {
      get
      {
        switch (eExportColumnSep)
        {
          case teExportColumnSeparator.COMMA:
            return ",";
          case teExportColumnSeparator.TAB:
            return "\t";
          default:
            return ";";
        }
      }
      set
      {
        switch (value)
        {
          case ",":
            eExportColumnSep = teExportColumnSeparator.COMMA;
            break;

          case "\t":
            eExportColumnSep = teExportColumnSeparator.TAB;
            break;

          default:
            eExportColumnSep = teExportColumnSeparator.SEMICOLON;
            break;
        }
      }
    }

    /// <summary>
    /// Joins the two formats with a single space. With the defaults this gives "MM/dd/yyyy hh:mm:ss
    /// tt".
    /// </summary>
    public static string DateAndTimeFormat
    {
      get
      {
        return DateFormat + " " + TimeFormat;
      }
    }

    #endregion


    #region Private members

    /// <summary>
    /// Names the persisted fields and fixes the element order in the saved file. Each entry must
    /// match a public static field name exactly, because both methods resolve it with GetField; an
    /// entry with no matching field is skipped without notice.
    /// </summary>
    private static string[] m_aFieldNames = { "IsFirstProgramStart",
      "WindowState",
      "WindowLocationX",
      "WindowLocationY",
      "WindowWidth",
      "WindowHeight",
      "DockWindowIndex",
      "DockWindowViewOptions",
      "DockWindowMeasParams",
      "GPSDataSubDatasetsVisible",
      "Language", 
      "SelectedCOMPort",      
      "LastSuccessfulCOMPort",
      "OpenedDatasetArchivePath", 
      "DateFormat",
      "TimeFormat",
      "CheckTimeDeviation",
      "ConfirmTimeCorrection",
      "ExportDecimalSeparator",
      "eExportColumnSep",
      "ExportToOneFile",
      "StartWithTVC",
      "WarnCalibration",
      "WarnDaysBeforeCal",
      "DirectoryDatabase",
      "DirectoryExport",
      "DirectoryDeviceSetups",
      "DirectoryStandards",
      "PathReportLogo",
      "GPSFormat",
      "GPSAltitudeUnit",
      "GPSSiteDataAutoFill",
      "GPSSiteAutoFillRadius",
      "GPSSitesPath",
      "LineColorTrace1",
      "LineColorTrace2",
      "LineColorTrace3",
      "LineColorMarker",
      "LineColorLimit",
      "ColorCondIn",
      "ColorCondOut",
      "PrintReportDeviceInfo",
      "PrintReportCalDueDate",
      "PrintReportLocation",
      "PrintReportComment",
      "PrintReportPictures",
      "PrintReportTableValues",
      "PrintReportGraphic",
      "PrintReportMeasParams",
      "PrintReportInfoOrder",
      "PrintReportPicturesOrder",
      "PrintReportTableValuesOrder",
      "PrintReportGraphicOrder",
      "PrintReportMeasParamsOrder",
      "LiveMeasTimerStartDateTime",
      "LiveMeasTimerInterval",
      "LiveMeasTimerDuration",
      "LiveMeasHistoryTimeScale",
      "LiveMeasAvgTime",
      "LiveMeasMeasView",
      "LiveMeasResultType",
      "LiveMeasFrequencyCorrection",
      "LiveMeasFrequency",
      "LiveMeasAutoZeroInterval",
      "LiveMeasUnit",
      "LiveMeasResultsFormat",
      "LiveMeasEHProbeUse"
    };

    #endregion



    #region Public methods

    /// <summary>
    /// Writes one child element per listed field under the root NBM_PC_SW_Settings, with the value
    /// as its text. A failure while writing the file is caught and only traced, so the caller is
    /// not told that saving failed.
    /// </summary>
    public static void SaveSettings( string Path )
    {
      XmlElement    ElementParameter;
      XmlText       ParameterValue;
      string        strValue;
      Type          AppSettingsType = typeof( CApplicationSettings );
      FieldInfo     CurrentField;
      
      // Create a new xml document
      // .........................
      XmlDocument xmlDocument = new XmlDocument();
      xmlDocument.LoadXml( "<?xml version='1.0' encoding='Unicode'?> <NBM_PC_SW_Settings/>" );


      // Save the specified fields to file
      // .................................
      foreach ( string strFieldName in m_aFieldNames )
      {
        // Static | Public restricts the lookup to public static fields; without Static, GetField
        // would find nothing on this static class.
        CurrentField = AppSettingsType.GetField( strFieldName, BindingFlags.Static | BindingFlags.Public );

        if ( CurrentField != null )
        {
          // Types are compared exactly, so a field of any other type falls through to the final
          // else and is left out of the file.
          if ( CurrentField.FieldType == typeof( string ) )
          { strValue = (string)CurrentField.GetValue( null ); }

          else if ( CurrentField.FieldType == typeof( bool ) )
          { strValue = ( (bool)CurrentField.GetValue( null ) ).ToString(); }

          else if ( CurrentField.FieldType == typeof( int ) )
          { strValue = ( (int)CurrentField.GetValue( null ) ).ToString(); }

          else if ( CurrentField.FieldType == typeof( long ) )
          { strValue = ( (long)CurrentField.GetValue( null ) ).ToString(); }

          else if ( CurrentField.FieldType == typeof( Color ) )
          { strValue = ( (Color)CurrentField.GetValue( null ) ).ToArgb().ToString(); }

          else if ( CurrentField.FieldType == typeof( CDockWindowSettings ) )
          { strValue = ( (CDockWindowSettings)CurrentField.GetValue( null ) ).ToString(); }

          else if ( CurrentField.FieldType == typeof( teExportColumnSeparator ) )
          { strValue = ( (teExportColumnSeparator)CurrentField.GetValue( null ) ).ToString(); }

          else if ( CurrentField.FieldType == typeof( teNBM ) )
          { strValue = ( (teNBM)CurrentField.GetValue( null ) ).ToString(); }

          else
          { continue; }

          // The field name becomes the element name, which lets LoadSettings find the element with
          // a relative XPath of the same name.
          ElementParameter = xmlDocument.CreateElement( strFieldName );
          ParameterValue   = xmlDocument.CreateTextNode( strValue );

          ElementParameter.AppendChild( ParameterValue );
          xmlDocument.DocumentElement.AppendChild( ElementParameter );
        }
      }

      
      // Save to file
      // ............
      try
      { xmlDocument.Save( Path ); }

      catch
          {
            // The code goes to the trace listeners only, and no exception leaves this method.
            Trace.WriteLine( "0110" );
            Trace.Flush();
          }
    }


    /// <summary>
    /// Reads a file in the format SaveSettings writes and assigns each listed field that has a
    /// non-empty element. The whole loop runs inside one try, so a missing or malformed file, or
    /// the first parse error, ends loading. Fields processed before the error keep their new
    /// values; the rest keep their current ones.
    /// </summary>
    public static void LoadSettings( string Path )
    {
      try
      {
        XmlNode       XmlNodeField;
        XmlDocument   xmlDocument = new XmlDocument();
        FieldInfo     CurrentField;
        Type          AppSettingsType = typeof( CApplicationSettings );
        string strValue;

        
        // Load the settings file
        // ......................
        xmlDocument.XmlResolver = null;
        // Because XmlResolver is cleared just above, Load does not fetch external DTDs or entities
        // that the file references.
        xmlDocument.Load( Path );


        // Read the specified fields from file
        // ...................................
        foreach ( string strFieldName in m_aFieldNames )
        {
          
          // "./" plus the name selects only a direct child of the root. A missing element leaves
          // that field unchanged.
          XmlNodeField = xmlDocument.DocumentElement.SelectSingleNode( "./" + strFieldName );
          
          
          if ( XmlNodeField != null )
          {
            // An empty element has no child nodes and is skipped, so the field keeps its current
            // value.
            if ( XmlNodeField.HasChildNodes )
            {
              CurrentField = AppSettingsType.GetField( strFieldName, BindingFlags.Static | BindingFlags.Public );

              if ( CurrentField != null )
              {
                // Only the first child's Value is used; for elements written by SaveSettings this
                // is the text node.
                strValue = XmlNodeField.FirstChild.Value;

                if ( CurrentField.FieldType == typeof( string ) )
                { CurrentField.SetValue( null, strValue ); }


                else if ( CurrentField.FieldType == typeof( bool ) )
                {
                  // bool.Parse accepts the True and False that SaveSettings writes, in any case.
                  // Any other text throws and stops loading.
                  bool fValue = bool.Parse( strValue );
                  CurrentField.SetValue( null, fValue ); 
                }


                else if ( CurrentField.FieldType == typeof( int ) )
                {
                  int nValue = int.Parse( strValue );
                  CurrentField.SetValue( null, nValue ); 
                }


                else if ( CurrentField.FieldType == typeof( long ) )
                {
                  long nValue = long.Parse( strValue );
                  CurrentField.SetValue( null, nValue ); 
                }


                else if ( CurrentField.FieldType == typeof( Color ) )
                {
                  // Reverses the ToArgb step when saving. For example, a stored -65536 gives
                  // opaque red with alpha 255.
                  Color ColorValue = Color.FromArgb( int.Parse( strValue ) );
                  CurrentField.SetValue( null, ColorValue ); 
                }


                else if ( CurrentField.FieldType == typeof( CDockWindowSettings ) )
                { ((CDockWindowSettings)CurrentField.GetValue( null )).FromString( strValue ); }


                else if ( CurrentField.FieldType == typeof( teExportColumnSeparator ) )
                {
                  // The stored text must be a member name of the enum, as SaveSettings writes it;
                  // otherwise Enum.Parse throws and loading ends here.
                  teExportColumnSeparator eValue = (teExportColumnSeparator)Enum.Parse( typeof( teExportColumnSeparator ), strValue );
                  CurrentField.SetValue( null, eValue ); 
                }


                else if ( CurrentField.FieldType == typeof( teNBM ) )
                {
                  teNBM eValue = (teNBM)Enum.Parse( typeof( teNBM ), strValue );
                  CurrentField.SetValue( null, eValue ); 
                }
              }
            }
          }
        }
      }

      catch ( Exception ex )
      {
        // Logs the code with the exception type, such as FormatException for bad numbers or
        // FileNotFoundException for a missing file. The remaining fields are left as they are.
        Trace.WriteLine( "0111\t" + ex.GetType().ToString() );
        Trace.Flush();
        
        return;
      }
    }

    #endregion
  }
}
