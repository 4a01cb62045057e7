/*
 * Holds the common header of a stored measurement dataset: device, GPS, probe, standard, frequency
 * and unit settings, plus Temp* display settings that the common-block serializers do not write
 * and whose setters raise change events. A static factory picks a concrete header subclass from
 * the dataset type and hands it the reader, and two static helpers copy field values between
 * existing headers. SerializeCommonPart and DeserializeCommonPart write and read one shared binary
 * block. The block holds a version number, a fixed run of scalar fields, then a section whose
 * layout depends on the fine type, so the two methods must keep the same field order for every
 * fine type. Enum values travel as their names, and default-layout data below version 3 lacks one
 * field.
 */
#region Using directives

using System;
using Jalvanor.Constants.NBM;
using System.IO;

#endregion

namespace Jalvanor.Datasets.NBM
{
    /// <summary>
    /// Definition and Read function of the old format EMRLine Datasets
    /// </summary>
    public abstract class CDatasetHeader : CDatasetHeaderSubBase
    {
        // The constructor is protected in order to avoid direct instances
        // The CDatasetHeader is already contained in another class
        protected CDatasetHeader()
        {
        }

        /// <summary>
        /// Supplied by each concrete header. DatasetType names the dataset family,
        /// eAllowedDatasetFineTypes is the whitelist the DatasetFineType setter checks, and
        /// CurrentVersion is the number SerializeCommonPart writes.
        /// </summary>
        public abstract teNBM DatasetType { get; }
        protected abstract teNBM[] eAllowedDatasetFineTypes { get; }
        public abstract Type AllowedDatasetFineType { get; }
        protected abstract int CurrentVersion { get; }
        /// <summary>
        /// -1 means no version has been read yet. DeserializeCommonPart overwrites it with the
        /// stored value, and Version falls back to CurrentVersion while it stays negative.
        /// </summary>
        protected int m_nVersion = -1;

        #region Virtual methods

        /// <summary>
        /// Raised by the Temp* setters below. TempUnitChanged and TempResultsFormatChanged fire
        /// after every assignment, the X and Y events only when a bound actually changes, and the
        /// Changing/Changed pair fires around TempGraphResultsDisplay. Each is invoked with
        /// EventArgs.Empty.
        /// </summary>
        public event TempValueChangedDelegate TempUnitChanged;
        public event TempValueChangedDelegate TempResultsFormatChanged;
        public event TempValueChangedDelegate TempXMinMaxChanged;
        public event TempValueChangedDelegate TempYMinMaxChanged;
        public event TempValueChangedDelegate TempGraphResultsDisplayChanging;
        public event TempValueChangedDelegate TempGraphResultsDisplayChanged;
        /// <summary>
        /// Subscribes Handler to the event whose name matches EventName exactly and
        /// case-sensitively, but only if an equal delegate is not already in its invocation list,
        /// so repeated calls subscribe it once. An unknown name is ignored silently. Delegate
        /// equality compares target and method, so a new delegate wrapping the same method on the
        /// same object counts as already present.
        /// </summary>
        public void AddEventHandlerIfNotInList(String EventName, TempValueChangedDelegate Handler)
        {
            if (EventName == "TempUnitChanged")
            {
                // The null branch is needed because GetInvocationList cannot be called on an event
                // with no subscribers; the same pattern repeats for each event below.
                if (TempUnitChanged == null) TempUnitChanged += Handler;
                else if (Array.IndexOf(TempUnitChanged.GetInvocationList(), Handler) < 0) TempUnitChanged += Handler;
            }
            else if (EventName == "TempResultsFormatChanged")
            {
                if (TempResultsFormatChanged == null) TempResultsFormatChanged += Handler;
                else if (Array.IndexOf(TempResultsFormatChanged.GetInvocationList(), Handler) < 0) TempResultsFormatChanged += Handler;
            }
            else if (EventName == "TempXMinMaxChanged")
            {
                if (TempXMinMaxChanged == null) TempXMinMaxChanged += Handler;
                else if (Array.IndexOf(TempXMinMaxChanged.GetInvocationList(), Handler) < 0) TempXMinMaxChanged += Handler;
            }
            else if (EventName == "TempYMinMaxChanged")
            {
                if (TempYMinMaxChanged == null) TempYMinMaxChanged += Handler;
                else if (Array.IndexOf(TempYMinMaxChanged.GetInvocationList(), Handler) < 0) TempYMinMaxChanged += Handler;
            }
            else if (EventName == "TempGraphResultsDisplayChanging")
            {
                if (TempGraphResultsDisplayChanging == null) TempGraphResultsDisplayChanging += Handler;
                else if (Array.IndexOf(TempGraphResultsDisplayChanging.GetInvocationList(), Handler) < 0) TempGraphResultsDisplayChanging += Handler;
            }
            else if (EventName == "TempGraphResultsDisplayChanged")
            {
                if (TempGraphResultsDisplayChanged == null) TempGraphResultsDisplayChanged += Handler;
                else if (Array.IndexOf(TempGraphResultsDisplayChanged.GetInvocationList(), Handler) < 0) TempGraphResultsDisplayChanged += Handler;
            }
        }
        #endregion

        #region Static methods

        /// <summary>
        /// Creates a new instance based on the dataset type and returns the instance
        /// </summary>
        /// <param name="DatasetType">The dataset type, for that the new instance is created</param>
        /// <returns>The new dataset header instance</returns>
        public static CDatasetHeader NewDatasetHeader(teNBM DatasetType, BinaryReader SourceStream)
        {
            // Stays null when DatasetType matches none of the cases, and is returned as null then.
            CDatasetHeader DatasetHeader = null;
            // Any exception from a constructor is swallowed by the empty catch, so callers get
            // null instead of an error and must check for it; this method does not rewind
            // SourceStream afterwards.
            try
            {
                switch (DatasetType)
                {
                    case teNBM.XYZ:
                        DatasetHeader = new CDatasetHeaderXYZ(SourceStream);
                        break;
                    case teNBM.NOR:
                        DatasetHeader = new CDatasetHeaderNOR(SourceStream);
                        break;
                    case teNBM.HST:
                        DatasetHeader = new CDatasetHeaderHST(SourceStream);
                        break;
                    case teNBM.MON:
                        DatasetHeader = new CDatasetHeaderMON(SourceStream);
                        break;
                    case teNBM.SPA:
                        DatasetHeader = new CDatasetHeaderSPA(SourceStream);
                        break;
                    case teNBM.CON:
                        DatasetHeader = new CDatasetHeaderCON(SourceStream);
                        break;
                    case teNBM.TIM:
                        DatasetHeader = new CDatasetHeaderTIM(SourceStream);
                        break;

                    case teNBM.LFM:
                        DatasetHeader = new CDatasetHeaderLFM(SourceStream);
                        break;
                    case teNBM.LF3:
                        DatasetHeader = new CDatasetHeaderLF3(SourceStream);
                        break;
                    case teNBM.LFS:
                        DatasetHeader = new CDatasetHeaderLFS(SourceStream);
                        break;
                    case teNBM.LFP:
                        // LFP maps to CDatasetHeaderLFST rather than to a class named after LFP.
                        DatasetHeader = new CDatasetHeaderLFST(SourceStream);
                        break;
                    case teNBM.LFT:
                        DatasetHeader = new CDatasetHeaderLFT(SourceStream);
                        break;
                    case teNBM.WPH:
                        DatasetHeader = new CDatasetHeaderWPH(SourceStream);
                        break;
                    case teNBM.WPV:
                        DatasetHeader = new CDatasetHeaderWPV(SourceStream);
                        break;

                    case teNBM.DC3:
                        DatasetHeader = new CDatasetHeaderDC3(SourceStream);
                        break;

                    case teNBM.DCT:
                        DatasetHeader = new CDatasetHeaderDCT(SourceStream);
                        break;

                }
            }
            catch { }

            return DatasetHeader;
        }

        /// <summary>
        /// Copies all data from the source instance to the destination instance
        /// </summary>
        /// <param name="Source">The source instance</param>
        /// <param name="Destination">The destination instance</param>
        public static void CopyDatasetHeader(CDatasetHeader Source,
                                          CDatasetHeader Destination)
        {
            Object O;

            // Reflection runs over typeof(CDatasetHeader), not Source.GetType(), so fields a
            // subclass declares itself are left untouched in Destination. Values are assigned
            // as-is, so reference-type fields end up shared between the two headers, and
            // m_nVersion is copied along with the data. Source and Destination may be different
            // subclasses.
            foreach (System.Reflection.FieldInfo FI in typeof(CDatasetHeader).GetFields(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic))
            {
                O = FI.GetValue(Source);
                FI.SetValue(Destination, O);
            }

            // Field-like events are stored in private delegate fields, so the loop above also
            // copied Source's subscribers into Destination. Clearing all six here leaves
            // Destination with no handlers at all, including any it had before the copy.
            Destination.TempUnitChanged = null;
            Destination.TempResultsFormatChanged = null;
            Destination.TempXMinMaxChanged = null;
            Destination.TempYMinMaxChanged = null;
            Destination.TempGraphResultsDisplayChanging = null;
            Destination.TempGraphResultsDisplayChanged = null;
        }

        /// <summary>
        /// Copies all data from the source instance to the destination instance, related in DCT, DC3, EHP 
        /// </summary>
        /// <param name="Source">The source instance</param>
        /// <param name="Destination">The destination instance</param>
        public static void CopyDatasetHeaderForEHP_DCT_DC3(CDatasetHeader Source,
                                                           CDatasetHeader Destination)
        {
            // Copies only m_eFreqMode, m_eSpan, m_eFieldTyp and m_eMagneticUnit, assigning the
            // fields directly rather than through the property setters. Everything else in
            // Destination, including m_eEHPModeFlag and the event subscribers, keeps its current
            // value.
            Destination.m_eFreqMode = Source.m_eFreqMode;

            Destination.m_eSpan = Source.m_eSpan;
            
            Destination.m_eFieldTyp = Source.m_eFieldTyp;

             Destination.m_eMagneticUnit = Source.m_eMagneticUnit;
        }
        #endregion Static methods

        #region Properties

        public int Version
        {
            // Reports the version read from the stream, or CurrentVersion for a header that was
            // never deserialized or that read a negative value. DeserializeCommonPart relies on
            // this right after reading the version, to choose between the pre-3 and current
            // layouts.
            get { if (m_nVersion < 0) return CurrentVersion; else return m_nVersion; }
        }

        /// <summary>
        /// BinaryWriter.Write(string) rejects null, so this field, the serial numbers, the probe
        /// name, StandardName and AutoZeroInterval must hold strings before SerializeCommonPart
        /// runs for a layout that writes them.
        /// </summary>
        protected string m_strDeviceProductName;
        public string DeviceProductName
        {
            get { return m_strDeviceProductName; }
            set { SetString(ref m_strDeviceProductName, value); }
        }

        protected string m_strDeviceSerialNumber;
        public string DeviceSerialNumber
        {
            get { return m_strDeviceSerialNumber; }
            set { SetString(ref m_strDeviceSerialNumber, value); }
        }

        /// <summary>
        /// Round-tripped through DateTime.ToBinary and FromBinary, which keep the DateTimeKind
        /// along with the ticks; the other two dates are stored the same way.
        /// </summary>
        protected DateTime m_DeviceCalDueDate;
        public DateTime DeviceCalDueDate
        {
            get { return m_DeviceCalDueDate; }
            set { SetDateTime(ref m_DeviceCalDueDate, value); }
        }

        protected DateTime m_StoringDateTime;
        public DateTime StoringDateTime
        {
            get { return m_StoringDateTime; }
            set { SetDateTime(ref m_StoringDateTime, value); }
        }

        protected teNBM m_eDatasetFineType;
        public teNBM DatasetFineType
        {
            get { return m_eDatasetFineType; }
            set
            {
                // Only values present in the subclass's eAllowedDatasetFineTypes are accepted. Any
                // other value, or any value at all when the array is empty, throws before the
                // field changes. DeserializeCommonPart writes m_eDatasetFineType directly and so
                // bypasses this check.
                teNBM[] A = eAllowedDatasetFineTypes;
                bool HasFound = false;
                foreach (teNBM B in A)
                    if (value == B) HasFound = true;
                if (HasFound) SetEnum(ref m_eDatasetFineType, value);
                else throw new Exception("Fine type not allowed");
            }
        }

        protected teNBM m_eGPSFlag;
        public teNBM GPSFlag
        {
            get { return m_eGPSFlag; }
            set { SetEnum(ref m_eGPSFlag, value); }
        }
        public bool HasGPS
        {
            // True only for the NORMAL, FROZEN and DIFF flags; every other GPSFlag value counts as
            // having no position.
            get { return (m_eGPSFlag == teNBM.NORMAL || m_eGPSFlag == teNBM.FROZEN || m_eGPSFlag == teNBM.DIFF); }
        }

        public bool HasValidGPSAltitude
        {
            get { return false; }
        }

        protected double m_dGPSLatitude;
        public double GPSLatitude
        {
            get { return m_dGPSLatitude; }
            set { SetDouble(ref m_dGPSLatitude, value); }
        }

        protected double m_dGPSLongitude;
        public double GPSLongitude
        {
            get { return m_dGPSLongitude; }
            set { SetDouble(ref m_dGPSLongitude, value); }
        }

        protected float m_rGPSAltitude;
        public float GPSAltitude
        {
            get { return m_rGPSAltitude; }
            set { SetSingle(ref m_rGPSAltitude, value); }
        }

        protected string m_strProbeProductName;
        public string ProbeProductName
        {
            get { return m_strProbeProductName; }
            set { SetString(ref m_strProbeProductName, value); }
        }

        protected string m_strProbeSerialNumber;
        public string ProbeSerialNumber
        {
            get { return m_strProbeSerialNumber; }
            set { SetString(ref m_strProbeSerialNumber, value); }
        }

        protected DateTime m_ProbeCalDueDate;
        public DateTime ProbeCalDueDate
        {
            get { return m_ProbeCalDueDate; }
            set { SetDateTime(ref m_ProbeCalDueDate, value); }
        }

        protected teNBM m_eProbeFieldType;
        public teNBM ProbeFieldType
        {
            get { return m_eProbeFieldType; }
            set { SetEnum(ref m_eProbeFieldType, value); }
        }

        protected teNBM m_eProbeConnectionType;
        public teNBM ProbeConnectionType
        {
            get { return m_eProbeConnectionType; }
            set { SetEnum(ref m_eProbeConnectionType, value); }
        }

        /// <summary>
        /// The A and B frequency limits and the Emin/Emax ranges are serialized only in the default
        /// layout; the LF, WP and DC fine types neither write nor read them.
        /// </summary>
        protected float m_rProbeLowerFreqLimitA;
        public float ProbeLowerFreqLimitA
        {
            get { return m_rProbeLowerFreqLimitA; }
            set { SetSingle(ref m_rProbeLowerFreqLimitA, value); }
        }

        protected float m_rProbeUpperFreqLimitA;
        public float ProbeUpperFreqLimitA
        {
            get { return m_rProbeUpperFreqLimitA; }
            set { SetSingle(ref m_rProbeUpperFreqLimitA, value); }
        }
        protected float m_rProbeLowerFreqLimitB;
        public float ProbeLowerFreqLimitB
        {
            get { return m_rProbeLowerFreqLimitB; }
            set { SetSingle(ref m_rProbeLowerFreqLimitB, value); }
        }

        protected float m_rProbeUpperFreqLimitB;
        public float ProbeUpperFreqLimitB
        {
            get { return m_rProbeUpperFreqLimitB; }
            set { SetSingle(ref m_rProbeUpperFreqLimitB, value); }
        }

        protected float m_rProbeEminA;
        public float ProbeEminA
        {
            get { return m_rProbeEminA; }
            set { SetSingle(ref m_rProbeEminA, value); }
        }

        protected float m_rProbeEmaxA;
        public float ProbeEmaxA
        {
            get { return m_rProbeEmaxA; }
            set { SetSingle(ref m_rProbeEmaxA, value); }
        }

        protected float m_rProbeEminB;
        public float ProbeEminB
        {
            get { return m_rProbeEminB; }
            set { SetSingle(ref m_rProbeEminB, value); }
        }

        protected float m_rProbeEmaxB;
        public float ProbeEmaxB
        {
            get { return m_rProbeEmaxB; }
            set { SetSingle(ref m_rProbeEmaxB, value); }
        }

        /// <summary>
        /// Reference to shaped probe using or not.
        /// </summary>
        protected teNBM m_eShapedProbe;
        public teNBM ShapedProbe
        {
            get { return m_eShapedProbe; }
            set { SetEnum(ref m_eShapedProbe, value); }
        }
        public bool IsShapedProbe
        {
            // True only when m_eShapedProbe is YES; any other value reads as false.
            get { return (m_eShapedProbe == teNBM.YES); }
        }

        /// <summary>
        /// StandardID and StandardName are written in the LF, WPV, WPH and default layouts but not
        /// in the DC layouts, so a DC header keeps whatever values it held before reading.
        /// </summary>
        protected int m_nStandardID;
        public int StandardID
        {
            get { return m_nStandardID; }
            set { SetInt32(ref m_nStandardID, value); }
        }
        protected string m_strStandardName;
        public string StandardName
        {
            get { return m_strStandardName; }
            set { SetString(ref m_strStandardName, value); }
        }
        protected teNBM m_eApplyStandard;
        public teNBM ApplyStandard
        {
            get { return m_eApplyStandard; }
            set { SetEnum(ref m_eApplyStandard, value); }
        }
        /// <summary>
        /// ApplyStandard itself is stored only in the default layout; this flag is true only for
        /// ON.
        /// </summary>
        public bool IsApplyStandard
        {
            get { return (m_eApplyStandard == teNBM.ON); }
        }

        /// <summary>
        /// Frequency, FrequencyCorrection, ErefE, ErefH and CombiProbeUse are likewise serialized
        /// only in the default layout.
        /// </summary>
        protected double m_dFrequency;
        public double Frequency
        {
            get { return m_dFrequency; }
            set { SetDouble(ref m_dFrequency, value); }
        }

        protected teNBM m_eFrequencyCorrection;
        public teNBM FrequencyCorrection
        {
            get { return m_eFrequencyCorrection; }
            set { SetEnum(ref m_eFrequencyCorrection, value); }
        }
        public bool IsFrequencyCorrection
        {
            get { return (m_eFrequencyCorrection == teNBM.ON); }
        }

        protected float m_rErefE;
        public float ErefE
        {
            get { return m_rErefE; }
            set { SetSingle(ref m_rErefE, value); }
        }

        protected float m_rErefH;
        public float ErefH
        {
            get { return m_rErefH; }
            set { SetSingle(ref m_rErefH, value); }
        }

        protected teNBM m_eCombiProbeUse;
        public teNBM CombiProbeUse
        {
            get { return m_eCombiProbeUse; }
            set { SetEnum(ref m_eCombiProbeUse, value); }
        }
        /// <summary>
        /// Unit, FirstDisplayUnit and ResultsFormat are written in every layout, each as its enum
        /// name.
        /// </summary>
        protected teNBM m_eUnit;
        public teNBM Unit
        {
            get { return m_eUnit; }
            set { SetEnum(ref m_eUnit, value); }
        }

        /// <summary>
        /// In default-layout data older than version 3 this field is not stored, and
        /// DeserializeCommonPart copies Unit into it instead.
        /// </summary>
        protected teNBM m_eFirstDisplayUnit;
        public teNBM FirstDisplayUnit
        {
            get { return m_eFirstDisplayUnit; }
            set { SetEnum(ref m_eFirstDisplayUnit, value); }
        }

        protected teNBM m_eTempUnit;
        public teNBM TempUnit
        {
            get { return m_eTempUnit; }
            set
            {
                // The event fires after each assignment whether or not the value differs from the
                // old one; unlike TempXMin and the other bounds, this setter has no equality check
                // of its own.
                SetEnum(ref m_eTempUnit, value);
                if (TempUnitChanged != null) TempUnitChanged(EventArgs.Empty);
                return;
            }
        }

        protected teNBM m_eResultsFormat;
        public teNBM ResultsFormat
        {
            get { return m_eResultsFormat; }
            set { SetEnum(ref m_eResultsFormat, value); }
        }

        protected teNBM m_eTempResultsFormat;
        public teNBM TempResultsFormat
        {
            get { return m_eTempResultsFormat; }
            set
            {
                SetEnum(ref m_eTempResultsFormat, value);
                if (TempResultsFormatChanged != null) TempResultsFormatChanged(EventArgs.Empty);
                return;
            }
        }

        protected teNBM m_eTempGraphResultsDisplay;
        public teNBM TempGraphResultsDisplay
        {
            get { return m_eTempGraphResultsDisplay; }
            set
            {
                // Changing subscribers run while the old value is still in place, and Changed
                // subscribers see the new one; both fire on every assignment.
                if (TempGraphResultsDisplayChanging != null) TempGraphResultsDisplayChanging(EventArgs.Empty);
                SetEnum(ref m_eTempGraphResultsDisplay, value);
                if (TempGraphResultsDisplayChanged != null) TempGraphResultsDisplayChanged(EventArgs.Empty);
                return;
            }
        }

        protected float m_rTempXMin;
        public float TempXMin
        {
            get { return m_rTempXMin; }
            set
            {
                // Returns early for an equal value so TempXMinMaxChanged fires only on real
                // changes. NaN never compares equal, so assigning NaN fires the event every time,
                // even when the field already holds NaN. TempXMin and TempXMax share one event, so
                // a handler cannot tell which bound moved.
                if (value == m_rTempXMin) return;
                SetSingle(ref m_rTempXMin, value);
                if (TempXMinMaxChanged != null) TempXMinMaxChanged(EventArgs.Empty);
            }
        }

        protected float m_rTempXMax;
        public float TempXMax
        {
            get { return m_rTempXMax; }
            set
            {
                if (value == m_rTempXMax) return;
                SetSingle(ref m_rTempXMax, value);
                if (TempXMinMaxChanged != null) TempXMinMaxChanged(EventArgs.Empty);
            }
        }

        protected float m_rTempYMin;
        public float TempYMin
        {
            get { return m_rTempYMin; }
            set
            {
                // Same early return and NaN behaviour as the X bounds; TempYMin and TempYMax share
                // TempYMinMaxChanged.
                if (value == m_rTempYMin) return;
                SetSingle(ref m_rTempYMin, value);
                if (TempYMinMaxChanged != null) TempYMinMaxChanged(EventArgs.Empty);
            }
        }

        protected float m_rTempYMax;
        public float TempYMax
        {
            get { return m_rTempYMax; }
            set
            {
                if (value == m_rTempYMax) return;
                SetSingle(ref m_rTempYMax, value);
                if (TempYMinMaxChanged != null) TempYMinMaxChanged(EventArgs.Empty);
            }
        }

        protected int m_nTempMarker1SubIndex;
        public int TempMarker1SubIndex
        {
            get { return m_nTempMarker1SubIndex; }
            set { SetInt32(ref m_nTempMarker1SubIndex, value); }
        }

        protected float m_rTempMarker1X;
        public float TempMarker1X
        {
            get { return m_rTempMarker1X; }
            set { SetSingle(ref m_rTempMarker1X, value); }
        }

        protected float m_rTempMarker1Y;
        public float TempMarker1Y
        {
            get { return m_rTempMarker1Y; }
            set { SetSingle(ref m_rTempMarker1Y, value); }
        }
        protected bool m_fTempLimitVisible;
        public bool TempLimitVisible
        {
            get { return m_fTempLimitVisible; }
            // Assigned directly, without the base helper the other setters use and without raising
            // any event; TempZoomed works the same way.
            set { m_fTempLimitVisible = value; }
        }

        protected float m_rTempLimitY;
        public float TempLimitY
        {
            get { return m_rTempLimitY; }
            set { SetSingle(ref m_rTempLimitY, value); }
        }

        protected bool m_fTempZoomed;
        public bool TempZoomed
        {
            get { return m_fTempZoomed; }
            set { m_fTempZoomed = value; }
        }

        /// <summary>
        /// Stored only in the default layout, as the last field of that section.
        /// </summary>
        protected string m_strAutoZeroInterval;
        public string AutoZeroInterval
        {
            get { return m_strAutoZeroInterval; }
            set { SetString(ref m_strAutoZeroInterval, value); }
        }

        /// <summary>
        /// Private rather than protected, so subclasses reach these four fields and the EHP flag
        /// only through their properties. CopyDatasetHeaderForEHP_DCT_DC3 and the serializers can
        /// still touch them directly because they are members of this class.
        /// </summary>
        private teNBM m_eFreqMode;
        public teNBM FreqMode
        {
            get { return m_eFreqMode; }
            set { SetEnum(ref m_eFreqMode, value); }
        }

        private teNBM m_eSpan;
        public teNBM Span
        {
            get { return m_eSpan; }
            set { SetEnum(ref m_eSpan, value); }
        }

        private teNBM m_eFieldTyp;
        public teNBM FieldTyp
        {
            get { return m_eFieldTyp; }
            set { SetEnum(ref m_eFieldTyp, value); }
        }

        private teNBM m_eMagneticUnit;
        public teNBM MagneticUnit
        {
            get { return m_eMagneticUnit; }
            set { SetEnum(ref m_eMagneticUnit, value); }
        }

        /// <summary>
        /// Neither written nor read by the common-part serializers, nor copied by
        /// CopyDatasetHeaderForEHP_DCT_DC3; CopyDatasetHeader does copy it, since it is a
        /// non-public instance field of this class.
        /// </summary>
        private teNBM m_eEHPModeFlag;
        public teNBM EHPMode
        {
            get { return m_eEHPModeFlag; }
            set { SetEnum(ref m_eEHPModeFlag, value); }
        }

        #endregion

        #region Serialization functions

        #region Serialization of data

        /// <summary>
        /// Writes the shared header block that DeserializeCommonPart reads back: a fixed sequence
        /// of fields, then a section chosen by m_eDatasetFineType. Any change to the order or to a
        /// case must be mirrored in DeserializeCommonPart, or the reader will misinterpret every
        /// byte that follows.
        /// </summary>
        protected override void SerializeCommonPart(BinaryWriter bw)
        {       
            // Stamps CurrentVersion rather than m_nVersion, so a header read from version-2 data
            // is written back as the current version and in the current layout, FirstDisplayUnit
            // included.
            bw.Write(CurrentVersion);
            // Enums are stored as their names and read back with Enum.Parse, so renaming a teNBM
            // member makes existing data unreadable, while reordering members does not. A value
            // with no named member is written as digits, which Enum.Parse also accepts.
            bw.Write(m_eDatasetFineType.ToString());
            bw.Write(m_strDeviceProductName);
            bw.Write(m_strDeviceSerialNumber);
            bw.Write(m_DeviceCalDueDate.ToBinary());
            bw.Write(m_StoringDateTime.ToBinary());
            bw.Write(m_eGPSFlag.ToString());
            bw.Write(m_dGPSLatitude);
            bw.Write(m_dGPSLongitude);
            bw.Write(m_rGPSAltitude);
            bw.Write(m_strProbeProductName);
            bw.Write(m_strProbeSerialNumber);
            // Reads through the property instead of the field; the getter returns
            // m_ProbeCalDueDate unchanged, so the bytes are the same.
            bw.Write(this.ProbeCalDueDate.ToBinary());

            // Fine types choose one of four layouts. The LF group with WPV and the WPH group write
            // the same fields in the same order; the DC group drops StandardID and StandardName;
            // every other fine type, including any not listed, uses the default layout. The
            // default label sitting mid-switch has no effect on which case matches.
            switch (m_eDatasetFineType)
            {
                case teNBM.LFS:
                case teNBM.LFP:
                case teNBM.LF3:
                case teNBM.LFM:
                case teNBM.LFT:
                case teNBM.WPV:

                    bw.Write(m_eProbeConnectionType.ToString());
                    bw.Write(m_nStandardID);
                    bw.Write(m_strStandardName);
                    bw.Write(m_eUnit.ToString());
                    bw.Write(m_eFirstDisplayUnit.ToString());
                    bw.Write(m_eResultsFormat.ToString());

                    // These four private fields close the LF/WPV section.
                    bw.Write(m_eFreqMode.ToString());
                    bw.Write(m_eSpan.ToString());
                    bw.Write(m_eFieldTyp.ToString());
                    bw.Write(m_eMagneticUnit.ToString());
                    break;

                default:
                    {
                        // The default layout is the only one that stores ProbeFieldType, the A/B
                        // limits and ranges, ShapedProbe, ApplyStandard and the frequency and
                        // reference values.
                        bw.Write(m_eProbeFieldType.ToString());
                        bw.Write(m_eProbeConnectionType.ToString());

                        bw.Write(m_rProbeLowerFreqLimitA);
                        bw.Write(m_rProbeUpperFreqLimitA);
                        bw.Write(m_rProbeLowerFreqLimitB);
                        bw.Write(m_rProbeUpperFreqLimitB);
                        bw.Write(m_rProbeEminA);
                        bw.Write(m_rProbeEmaxA);
                        bw.Write(m_rProbeEminB);
                        bw.Write(m_rProbeEmaxB);
                        bw.Write(m_eShapedProbe.ToString());

                        bw.Write(m_nStandardID);
                        bw.Write(m_strStandardName);
                        bw.Write(m_eApplyStandard.ToString());

                        bw.Write(m_dFrequency);
                        bw.Write(m_eFrequencyCorrection.ToString());
                        bw.Write(m_rErefE);
                        bw.Write(m_rErefH);
                        bw.Write(m_eCombiProbeUse.ToString());
                        bw.Write(m_eUnit.ToString());
                        bw.Write(m_eFirstDisplayUnit.ToString());
                        bw.Write(m_eResultsFormat.ToString());
                        bw.Write(m_strAutoZeroInterval);
                    }
                    break;

                // WPH and WPH2 produce the same bytes as the LF/WPV group, under separate case
                // labels.
                case teNBM.WPH:
                case teNBM.WPH2:
                    bw.Write(m_eProbeConnectionType.ToString());
                    bw.Write(m_nStandardID);
                    bw.Write(m_strStandardName);
                    bw.Write(m_eUnit.ToString());
                    bw.Write(m_eFirstDisplayUnit.ToString());
                    bw.Write(m_eResultsFormat.ToString());

                    bw.Write(m_eFreqMode.ToString());
                    bw.Write(m_eSpan.ToString());
                    bw.Write(m_eFieldTyp.ToString());
                    bw.Write(m_eMagneticUnit.ToString());
                    break;

                // DC fine types store no standard data; ProbeConnectionType is followed by the
                // three unit and format enums and the four private fields.
                case teNBM.DC3_FFT:
                case teNBM.DC3_FIR:
                case teNBM.DCT_FFT:
                case teNBM.DCT_FIR:
                    bw.Write(m_eProbeConnectionType.ToString());
                    bw.Write(m_eUnit.ToString());
                    bw.Write(m_eFirstDisplayUnit.ToString());
                    bw.Write(m_eResultsFormat.ToString());
                    bw.Write(m_eFreqMode.ToString());
                    bw.Write(m_eSpan.ToString());
                    bw.Write(m_eFieldTyp.ToString());
                    bw.Write(m_eMagneticUnit.ToString());
                    break;

            }
        }
        #endregion

        #region Deserialization of data

        /// <summary>
        /// Reads the block written by SerializeCommonPart, assigning fields directly so no setters,
        /// checks or events run. An unknown enum name makes Enum.Parse throw, and running out of
        /// data makes the reader throw EndOfStreamException; fields read before the failure stay
        /// assigned.
        /// </summary>
        protected override void DeserializeCommonPart(BinaryReader br)
        {
            // Stored first so that the Version property reflects the data before the
            // version-dependent part below is read.
            m_nVersion = br.ReadInt32();

            String Buffer = br.ReadString();
            // Must be read before the switch below, because its value selects which layout
            // follows.
            m_eDatasetFineType = (teNBM)Enum.Parse(typeof(teNBM), Buffer);
            m_strDeviceProductName = br.ReadString();
            m_strDeviceSerialNumber = br.ReadString();
            long lBuffer = br.ReadInt64();
            m_DeviceCalDueDate = DateTime.FromBinary(lBuffer);
            lBuffer = br.ReadInt64();
            m_StoringDateTime = DateTime.FromBinary(lBuffer);
            Buffer = br.ReadString();
            m_eGPSFlag = (teNBM)Enum.Parse(typeof(teNBM), Buffer);
            m_dGPSLatitude = br.ReadDouble();
            m_dGPSLongitude = br.ReadDouble();
            m_rGPSAltitude = br.ReadSingle();
            m_strProbeProductName = br.ReadString();
            m_strProbeSerialNumber = br.ReadString();
            lBuffer = br.ReadInt64();
            m_ProbeCalDueDate = DateTime.FromBinary(lBuffer);
            // Each case mirrors the matching case in SerializeCommonPart field for field; fields a
            // layout does not contain keep the values they had before this call.
            switch (m_eDatasetFineType)
            {
                case teNBM.LFS:
                case teNBM.LFP:
                case teNBM.LF3:
                case teNBM.LFM:
                case teNBM.LFT:
                case teNBM.WPV:

                    Buffer = br.ReadString();
                    m_eProbeConnectionType = (teNBM)Enum.Parse(typeof(teNBM), Buffer);
                    m_nStandardID = br.ReadInt32();
                    m_strStandardName = br.ReadString();

                    Buffer = br.ReadString();
                    m_eUnit = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eFirstDisplayUnit = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eResultsFormat = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eFreqMode = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eSpan = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eFieldTyp = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eMagneticUnit = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    break;

                default:
                    {
                        Buffer = br.ReadString();
                        m_eProbeFieldType = (teNBM)Enum.Parse(typeof(teNBM), Buffer);
                        Buffer = br.ReadString();
                        m_eProbeConnectionType = (teNBM)Enum.Parse(typeof(teNBM), Buffer);
                        m_rProbeLowerFreqLimitA = br.ReadSingle();
                        m_rProbeUpperFreqLimitA = br.ReadSingle();
                        m_rProbeLowerFreqLimitB = br.ReadSingle();
                        m_rProbeUpperFreqLimitB = br.ReadSingle();
                        m_rProbeEminA = br.ReadSingle();
                        m_rProbeEmaxA = br.ReadSingle();
                        m_rProbeEminB = br.ReadSingle();
                        m_rProbeEmaxB = br.ReadSingle();
                        Buffer = br.ReadString();
                        m_eShapedProbe = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                        m_nStandardID = br.ReadInt32();
                        m_strStandardName = br.ReadString();
                        Buffer = br.ReadString();
                        m_eApplyStandard = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                        m_dFrequency = br.ReadDouble();
                        Buffer = br.ReadString();
                        m_eFrequencyCorrection = (teNBM)Enum.Parse(typeof(teNBM), Buffer);
                        m_rErefE = br.ReadSingle();
                        m_rErefH = br.ReadSingle();
                        Buffer = br.ReadString();
                        m_eCombiProbeUse = (teNBM)Enum.Parse(typeof(teNBM), Buffer);
                        Buffer = br.ReadString();
                        m_eUnit = (teNBM)Enum.Parse(typeof(teNBM), Buffer);
                        // Example: version-2 data has no FirstDisplayUnit string, so the field is
                        // set equal to Unit and the next string read is ResultsFormat; with
                        // version 3 or later the extra string is consumed first. Only the default
                        // layout has this check; the other layouts always read FirstDisplayUnit.
                        if (Version < 3)
                        {
                            m_eFirstDisplayUnit = m_eUnit;
                        }
                        else
                        {
                            Buffer = br.ReadString();
                            m_eFirstDisplayUnit = (teNBM)Enum.Parse(typeof(teNBM), Buffer);
                        }
                        Buffer = br.ReadString();
                        m_eResultsFormat = (teNBM)Enum.Parse(typeof(teNBM), Buffer);
                        m_strAutoZeroInterval = br.ReadString();
                    }
                    break;

                // Same field sequence as the LF/WPV case above.
                case teNBM.WPH:
                case teNBM.WPH2:
                    Buffer = br.ReadString();
                    m_eProbeConnectionType = (teNBM)Enum.Parse(typeof(teNBM), Buffer);
                    m_nStandardID = br.ReadInt32();
                    m_strStandardName = br.ReadString();

                    Buffer = br.ReadString();
                    m_eUnit = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eFirstDisplayUnit = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eResultsFormat = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eFreqMode = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eSpan = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eFieldTyp = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eMagneticUnit = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    break;

                // No StandardID or StandardName is read here, matching the DC case of
                // SerializeCommonPart.
                case teNBM.DC3_FFT:
                case teNBM.DC3_FIR:
                case teNBM.DCT_FFT:
                case teNBM.DCT_FIR:


                    Buffer = br.ReadString();
                    m_eProbeConnectionType = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eUnit = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eFirstDisplayUnit = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eResultsFormat = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eFreqMode = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eSpan = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eFieldTyp = (teNBM)Enum.Parse(typeof(teNBM), Buffer);

                    Buffer = br.ReadString();
                    m_eMagneticUnit = (teNBM)Enum.Parse(typeof(teNBM), Buffer);


                    break;
            }
        }

        #endregion

        #endregion

    }
}
