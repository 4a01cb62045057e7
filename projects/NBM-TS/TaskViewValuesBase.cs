/*
 * Shows the values of the current dataset in two read-only grids, with the columns picked by the
 * dataset's fine type. DatasetToDisplayChanged hooks the header's change events, sets which view
 * options are shown, marks the view dirty and, when m_fActive is set, calls DisplayDataset.
 * DisplayDataset copies header settings into the options panel and calls DisplayDatasetHelper,
 * which clears both grids and hands off to one DisplayDatasetXXX filler. Each filler sets up
 * columns with DoColumnHeaderXXX, adds rows, paints cells red where the warning code is 2, and
 * sizes the grid with SetDGV1ToMaxPossibleHeight (and, for S1,
 * SetDGV2ToMaxPossibleHeightLocation). The preferred grid heights are shared state: the setters
 * store them, HScrollBar_VisibleChanged adjusts them, and the control's SizeChanged handler
 * applies them again.
 */
using System;
using System.Windows.Forms;

namespace Jalvanor.NBM_TS
{
    public partial class TaskViewValuesBase : TaskViewDatasetBase
    {
        /// <summary>
        /// Options panel handed out through DockWindowViewOptionsContent. Its Unit, NumberFormat
        /// and GPSData values steer the fillers, and its change events trigger an immediate refill
        /// through the ViewOptions_* handlers.
        /// </summary>
        protected ViewOptionsValues m_ViewOptions = new ViewOptionsValues();
        /// <summary>
        /// Gates immediate redraws. When false, DatasetToDisplayChanged and the unit and
        /// number-format handlers do not touch the grids, so a change only leaves
        /// m_fSomethingHasChanged set for the next DisplayDataset call.
        /// </summary>
        protected bool m_fActive;
        /// <summary>
        /// Dirty flag checked by DisplayDataset. It starts true so the first call fills the grids.
        /// It is set by dataset changes and by the header and global format events, and cleared
        /// after each full redraw.
        /// </summary>
        private bool m_fSomethingHasChanged = true;
        /// <summary>
        /// Height the content of grid 1 wants: column header plus all rows, grown or shrunk by the
        /// horizontal scroll bar height. It is kept even when the grid is clamped, so the control's
        /// resize handler can restore it when more room appears.
        /// </summary>
        private int m_nPreferedDGV1Height;
        /// <summary>
        /// Same as m_nPreferedDGV1Height, but for grid 2. It is set by
        /// SetDGV2ToMaxPossibleHeightLocation and adjusted by HScrollBar_VisibleChanged.
        /// </summary>
        private int m_nPreferedDGV2Height;
        /// <summary>
        /// One flag shared by both grids. HScrollBar_VisibleChanged sets it when a scroll bar's
        /// appearance changed a preferred height. The height setters read and clear it, and when it
        /// is set they assign Height a second time.
        /// </summary>
        private bool m_fHScrollBarHasModifiedHeight = false;
        /// <summary>
        /// Each header event gets a delegate held in a field. The same instance is then passed to
        /// AddEventHandlerIfNotInList on every dataset change, rather than a new delegate each
        /// time.
        /// </summary>
        private Jalvanor.Datasets.NBM.TempValueChangedDelegate m_TempUnitChangedDel;
        private Jalvanor.Datasets.NBM.TempValueChangedDelegate m_TempResultsFormatChangedDel;
        private Jalvanor.Datasets.NBM.TempValueChangedDelegate m_TempXMinMaxChangedDel;
        private Jalvanor.Datasets.NBM.TempValueChangedDelegate m_TempYMinMaxChangedDel;
        private Jalvanor.Datasets.NBM.TempValueChangedDelegate m_TempGraphResultsDisplayChangingDel;
        private Jalvanor.Datasets.NBM.TempValueChangedDelegate m_TempGraphResultsDisplayChangedDel;
        /// <summary>
        /// The nine numbered columns of grid 1 in display order, without ColumnEmpty1. Fillers
        /// whose column count depends on options address them by a running index instead of by
        /// name.
        /// </summary>
        private DataGridViewTextBoxColumn[] m_aDGV1Columns;

        /// <summary>
        /// Builds the grids and labels, collects the grid 1 columns, wires scroll bar events and
        /// creates the header-event delegates. InitializeComponent must run first because every
        /// later step uses the controls it creates.
        /// </summary>
        public TaskViewValuesBase()
        {
            InitializeComponent();

            // Order matters: index i here must match caption index i in the fillers that use
            // ColIndex, and grid column i, since the hiding loops index dataGridView1.Columns from
            // the same position.
            m_aDGV1Columns = new DataGridViewTextBoxColumn[9] {Column101, Column102, Column103, Column104, Column105,
                                                               Column106, Column107, Column108, Column109};

            // connect scrollbar VisibleChanged events for recalculation of the datagridview heights
            foreach (Control ctrl in dataGridView1.Controls)
            {
                // A DataGridView keeps its scroll bars as child controls. The exact type test
                // picks the horizontal one. Its VisibleChanged event lets the preferred height
                // grow or shrink by the bar's height, so the bar does not cover the last row.
                if (ctrl.GetType() == typeof(HScrollBar))
                {
                    ctrl.VisibleChanged += new EventHandler(HScrollBar_VisibleChanged);
                }
            }
            // Same hook for grid 2. HScrollBar_VisibleChanged tells the two grids apart by the
            // bar's Parent.
            foreach (Control ctrl in dataGridView2.Controls)
            {
                if (ctrl.GetType() == typeof(HScrollBar))
                {
                    ctrl.VisibleChanged += new EventHandler(HScrollBar_VisibleChanged);
                }
            }
            
            // Makes the options panel fill whatever dock window hosts it.
            m_ViewOptions.Dock = DockStyle.Fill;

            // Both the message label and the dataset header start hidden. DisplayDataset switches
            // them depending on whether a dataset is present.
            LabelMsgsVisible = false;
            DatasetHeaderVisible = false;
            
            // Unit, results-format and X-range changes share HandleMeasValuesChanges, which marks
            // the grids for refill. The Y-range change only updates the zoom label. The two
            // graph-results events get their own handlers.
            m_TempUnitChangedDel           = new Jalvanor.Datasets.NBM.TempValueChangedDelegate(HandleMeasValuesChanges);
            m_TempResultsFormatChangedDel  = new Jalvanor.Datasets.NBM.TempValueChangedDelegate(HandleMeasValuesChanges);
            m_TempXMinMaxChangedDel        = new Jalvanor.Datasets.NBM.TempValueChangedDelegate(HandleMeasValuesChanges);
            m_TempYMinMaxChangedDel        = new Jalvanor.Datasets.NBM.TempValueChangedDelegate(HandleYMinMaxChanged);
            m_TempGraphResultsDisplayChangingDel = new Jalvanor.Datasets.NBM.TempValueChangedDelegate(HandleGraphResultsDisplayChanging);
            m_TempGraphResultsDisplayChangedDel  = new Jalvanor.Datasets.NBM.TempValueChangedDelegate(HandleGraphResultsDisplayChanged);
        }
        /// <summary>
        /// Tab or window caption, looked up from CDictionary with a fixed key on every read.
        /// </summary>
        public override string Caption
        {
            get { return CDictionary.GetDictionaryEntry("TVValuesCaption"); }
        }
        /// <summary>
        /// Always the same options panel instance that the ViewOptions_* handlers listen to.
        /// </summary>
        public override UserControl DockWindowViewOptionsContent
        {
            get { return (m_ViewOptions); }
        }
        /// <summary>
        /// At run time, sets header fonts and header heights and translates the zoom label. The
        /// DesignMode return keeps the designer from running the font, Graphics and dictionary
        /// work.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            if (DesignMode)
            {
                return;
            }
            // ATTENTION: Always change corresponding values in the datagridviews in the designer manually!!!
            dataGridView1.ColumnHeadersDefaultCellStyle.Font = new System.Drawing.Font(Font.Name, 8F, 
                                                                                       System.Drawing.FontStyle.Bold);
            // Both grids get the same header font, so the one measurement below serves both.
            dataGridView2.ColumnHeadersDefaultCellStyle.Font = new System.Drawing.Font(Font.Name, 8F, 
                                                                                       System.Drawing.FontStyle.Bold);
            // The Graphics object is used only to measure text and is disposed right after the two
            // heights are set.
            System.Drawing.Graphics g = CreateGraphics();
            // Measures the current header text of Column101, which at this point is still its
            // designer text. Only the line height of the result is used.
            System.Drawing.SizeF size = g.MeasureString(Column101.HeaderText, dataGridView1.ColumnHeadersDefaultCellStyle.Font);
            // Header height is 1.5 times the measured text height, cut to an int. For example, a
            // measured 13.3 px gives (int)19.95 = 19 px. Fillers that start their running height
            // at ColumnHeadersHeight pick up this value.
            dataGridView1.ColumnHeadersHeight = (int)(size.Height * 1.5);
            dataGridView2.ColumnHeadersHeight = (int)(size.Height * 1.5);
            g.Dispose();

            // translate label
            labelDSZoomed.Text = CDictionary.GetDictionaryEntry(labelDSZoomed.Text);
        }
        /// <summary>
        /// Calls the base registration first, then subscribes to the options panel events and to
        /// application-wide format events.
        /// </summary>
        protected override void RegisterToEvents()
        {
            base.RegisterToEvents();

            // The unit and number-format handlers refill at once. The GPS handler also stores the
            // choice in CApplicationSettings.
            m_ViewOptions.UnitChanged += new EventHandler(ViewOptions_UnitChanged);
            m_ViewOptions.NumberFormatChanged += new EventHandler(ViewOptions_NumberFormatChanged);
            m_ViewOptions.GPSDataChanged += new EventHandler(ViewOptions_GPSDataChanged);
            // Time and date format changes both reach HandleDateTimeChanges, and GPS format and
            // height changes both reach HandleGPSValuesChanges. These only set the dirty flag, and
            // the refill waits for the next DisplayDataset call.
            CSharedObjects.TimeFormatChanged += new TimeFormatChangedDelegate(HandleDateTimeChanges);
            CSharedObjects.DateFormatChanged += new DateFormatChangedDelegate(HandleDateTimeChanges);
            CSharedObjects.GPSFormatChanged += new GPSFormatChangedDelegate(HandleGPSValuesChanges);
            CSharedObjects.GPSHeightChanged += new GPSHeightChangedDelegate(HandleGPSValuesChanges);
        }
        /// <summary>
        /// Reacts to a new dataset, or to null. After the base call, it hooks the header events and
        /// sets which view options are shown. It then marks the view dirty and redraws at once only
        /// when m_fActive is set.
        /// </summary>
        public override void DatasetToDisplayChanged(Jalvanor.Datasets.NBM.CDataset Dataset)
        {
            // The code below reads the header through m_DatasetToDisplay, not through the Dataset
            // argument.
            base.DatasetToDisplayChanged(Dataset);

            if (Dataset != null)
            {
                // The header is read once and reused for the six event hookups and the visibility
                // checks.
                Jalvanor.Datasets.NBM.CDatasetHeader dsh = m_DatasetToDisplay.DatasetHeader;

                // Each event name is paired with its stored delegate. AddEventHandlerIfNotInList
                // receives the same instance each time this dataset is shown again.
                dsh.AddEventHandlerIfNotInList("TempUnitChanged",           m_TempUnitChangedDel);
                dsh.AddEventHandlerIfNotInList("TempResultsFormatChanged",  m_TempResultsFormatChangedDel);
                dsh.AddEventHandlerIfNotInList("TempXMinMaxChanged",        m_TempXMinMaxChangedDel);
                dsh.AddEventHandlerIfNotInList("TempYMinMaxChanged",        m_TempYMinMaxChangedDel);
                dsh.AddEventHandlerIfNotInList("TempGraphResultsDisplayChanging", m_TempGraphResultsDisplayChangingDel);
                dsh.AddEventHandlerIfNotInList("TempGraphResultsDisplayChanged",  m_TempGraphResultsDisplayChangedDel);

                // For the listed first display units, the number-format choice is hidden. For any
                // other unit it is shown again, so the panel state never carries over from the
                // previous dataset.
                if (dsh.FirstDisplayUnit == Jalvanor.Constants.NBM.teNBM.lin_u         ||
                    dsh.FirstDisplayUnit == Jalvanor.Constants.NBM.teNBM.log_u         ||
                    dsh.FirstDisplayUnit == Jalvanor.Constants.NBM.teNBM.log_u_mag_dec ||
                    dsh.FirstDisplayUnit == Jalvanor.Constants.NBM.teNBM.log_u_mag_inc ||
                    dsh.FirstDisplayUnit == Jalvanor.Constants.NBM.teNBM.log_u_elec_dec||
                    dsh.FirstDisplayUnit == Jalvanor.Constants.NBM.teNBM.log_u_elec_inc||
                    dsh.FirstDisplayUnit == Jalvanor.Constants.NBM.teNBM.cur_u         ||
                    dsh.FirstDisplayUnit == Jalvanor.Constants.NBM.teNBM.avMagD        ||
                    dsh.FirstDisplayUnit == Jalvanor.Constants.NBM.teNBM.avMagI_D      ||
                    dsh.FirstDisplayUnit == Jalvanor.Constants.NBM.teNBM.avElecD       ||
                    dsh.FirstDisplayUnit == Jalvanor.Constants.NBM.teNBM.avElecI_D     ||
                    dsh.FirstDisplayUnit == Jalvanor.Constants.NBM.teNBM.avPowD        ||
                    dsh.FirstDisplayUnit == Jalvanor.Constants.NBM.teNBM.avPowI_D      )
                {
                    m_ViewOptions.NumberFormatVisible = false;
                }
                else
                {
                    m_ViewOptions.NumberFormatVisible = true;
                }
                // The combi probe unit option is shown only when the probe field type is cpt_cpa.
                m_ViewOptions.CombiProbeUnitVisible = (dsh.ProbeFieldType == Jalvanor.Constants.NBM.teNBM.cpt_cpa);
                // GPS option appears only if the header has GPS and the type qualifies. SPA also
                // needs more than one sub-dataset, and WPH also needs fine type wph_wph2. For
                // example, an SPA with 3 sub-datasets and GPS shows it, while one with a single
                // sub-dataset does not.
                m_ViewOptions.GPSDataVisible = (dsh.HasGPS &&
                                                (dsh.DatasetType == Jalvanor.Constants.NBM.teNBM.HST ||
                                                 (dsh.DatasetType == Jalvanor.Constants.NBM.teNBM.SPA && m_DatasetToDisplay.SubDatasets.Count > 1) ||
                                                 dsh.DatasetType == Jalvanor.Constants.NBM.teNBM.TIM ||
                                                 dsh.DatasetType == Jalvanor.Constants.NBM.teNBM.CON ||
                                                 dsh.DatasetType == Jalvanor.Constants.NBM.teNBM.LFT ||
                                                 dsh.DatasetType == Jalvanor.Constants.NBM.teNBM.PMA ||
                                                (dsh.DatasetType == Jalvanor.Constants.NBM.teNBM.WPH && dsh.DatasetFineType == Jalvanor.Constants.NBM.teNBM.wph_wph2)));
            }  
            // Marked dirty even for null, so that DisplayDataset, when it runs, either hides
            // everything or refills from scratch.
            m_fSomethingHasChanged = true;
            if (m_fActive)
            {
                DisplayDataset();
            }
        }
        /// <summary>
        /// Makes one column visible with its caption, alignment and start width. AutoSizeMode
        /// AllCells is set last, so the grid then fits the width to header and cell content. The
        /// widths summed by dataGridView_SizeChanged are the values in effect after that fitting.
        /// </summary>
        private void DoColumnHeaderXXX(ref DataGridViewTextBoxColumn Column, string HeaderText, int Width,
                                       DataGridViewContentAlignment Alignment)
        {
            // Body and header cells get the same alignment, so captions line up with their values.
            Column.Width = Width;
            Column.DefaultCellStyle.Alignment = Alignment;
            Column.HeaderCell.Style.Alignment = Alignment;
            Column.HeaderText = HeaderText;
            Column.Visible = true;
            Column.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
        }
        /// <summary>
        /// Sizes grid 1 to the requested content height, but only as far as the room left below it.
        /// Room is control height minus grid top minus 25 px, never below 30. Example: control 600
        /// high, grid top 191, room 384. A request of 250 gives height 250 with a horizontal bar
        /// only, while 500 gives 384 with both bars.
        /// </summary>
        private void SetDGV1ToMaxPossibleHeight(int Height)
        {
            int HeightMaxpossible = Size.Height - dataGridView1.Location.Y - 25;
            if (HeightMaxpossible < 30)
            {
                HeightMaxpossible = 30;
            }
            // Stored before clamping, so TaskViewValuesBase_SizeChanged can later ask for the full
            // height again when the control grows.
            m_nPreferedDGV1Height = Height;
            if (Height < HeightMaxpossible)
            {
                // All rows fit, so only a horizontal bar may be needed. Setting ScrollBars before
                // Height lets a VisibleChanged from that bar adjust m_nPreferedDGV1Height before
                // the height is applied.
                dataGridView1.ScrollBars = ScrollBars.Horizontal;

                // ATTENTION!!! The order of the two following statements is important! (Like in const. of this class.)
                dataGridView1.Height = m_nPreferedDGV1Height;

                // If assigning Height made the horizontal bar appear or vanish, the handler has
                // already changed m_nPreferedDGV1Height by the bar height. The second assignment
                // applies that corrected value. Example: 250 plus a 17 px bar becomes 267, so the
                // last row is not covered.
                if (m_fHScrollBarHasModifiedHeight)
                {
                    m_fHScrollBarHasModifiedHeight = false;

                    // ATTENTION!!! Du to the above event handling of the hscrollbar, we have to repeat
                    //              the same statement again!
                    dataGridView1.Height = m_nPreferedDGV1Height;
                }
            }
            else
            {
                // Content is taller than the room, so vertical scrolling is switched on and the
                // grid is clamped. The stored preferred height stays at the full request.
                dataGridView1.ScrollBars = ScrollBars.Both;
                dataGridView1.Height = HeightMaxpossible;
            }
        }
        /// <summary>
        /// Places the grid 2 caption 30 px below the bottom of grid 1 and grid 2 3 px below that
        /// caption, then sizes grid 2 by the same rules as grid 1. Example: grid 1 at Y 191, 120
        /// high, gives the caption at 341; with a 17 px caption, grid 2 sits at 361.
        /// </summary>
        private void SetDGV2ToMaxPossibleHeightLocation(int Height)
        {
            labelCaptionDGV2.Location = new System.Drawing.Point(labelCaptionDGV2.Location.X,
                                    dataGridView1.Location.Y + dataGridView1.Height + 30);
            dataGridView2.Location = new System.Drawing.Point(dataGridView2.Location.X,
                                     labelCaptionDGV2.Location.Y + labelCaptionDGV2.Height + 3);

            // Room is measured from grid 2's new top, so grid 1 must already have its final height
            // before this runs.
            int HeightMaxpossible = Size.Height - dataGridView2.Location.Y - 25;
            if (HeightMaxpossible < 30)
            {
                HeightMaxpossible = 30;
            }
            // Like grid 1, the unclamped request is kept for later resizes and scroll bar
            // adjustments.
            m_nPreferedDGV2Height = Height;
            if (Height < HeightMaxpossible)
            {
                dataGridView2.ScrollBars = ScrollBars.Horizontal;

                // ATTENTION!!! The order of the two following statements is important! (Like in const. of this class.)
                dataGridView2.Height = m_nPreferedDGV2Height;

                // The same flag is shared with grid 1. A bar change on either grid makes the next
                // height setter to run repeat its assignment.
                if (m_fHScrollBarHasModifiedHeight)
                {
                    m_fHScrollBarHasModifiedHeight = false;

                    // ATTENTION!!! Du to the above event handling of the hscrollbar, we have to repeat
                    //              the same statement again!
                    dataGridView2.Height = m_nPreferedDGV2Height;
                }
            }
            else
            {
                // Clamped grid 2 scrolls both ways, and its full request stays in
                // m_nPreferedDGV2Height.
                dataGridView2.ScrollBars = ScrollBars.Both;
                dataGridView2.Height = HeightMaxpossible;
            }
        }
        /// <summary>
        /// Removes the caption above grid 1 and moves the grid up by caption height plus 3 px. The
        /// Visible test keeps the shift from being applied twice. Each hide must pair with a prior
        /// show, or the grid drifts.
        /// </summary>
        private void HideLabelCaptionDGV1()
        {
            if (labelCaptionDGV1.Visible)
            {
                dataGridView1.Location = new System.Drawing.Point(dataGridView1.Location.X,
                                                                  dataGridView1.Location.Y - labelCaptionDGV1.Height - 3);
                labelCaptionDGV1.Visible = false;
            }
        }
        /// <summary>
        /// Reverse of HideLabelCaptionDGV1: it shows the caption and moves grid 1 down by caption
        /// height plus 3 px. Fillers call it before sizing, because the height setter measures room
        /// from the grid's top.
        /// </summary>
        private void ShowLabelCaptionDVG1()
        {
            if (!labelCaptionDGV1.Visible)
            {
                labelCaptionDGV1.Visible = true;
                dataGridView1.Location = new System.Drawing.Point(dataGridView1.Location.X,
                                                                  dataGridView1.Location.Y + labelCaptionDGV1.Height + 3);
            }
        }
        /// <summary>
        /// Fits one row to its content and returns the height. It also stores the height in
        /// RowTemplate, so rows added later start at that height. Fillers with many rows call it
        /// for the first row only and multiply, instead of resizing each row.
        /// </summary>
        private int AutoRowHeightHelper(int RowIndex, DataGridView dgv)
        {
            dgv.AutoResizeRow(RowIndex);
            int Height = dgv.Rows[RowIndex].Height;
            dgv.RowTemplate.Height = Height;
            return (Height);
        }
        /// <summary>
        /// Redraws only if something has changed. With no dataset it hides grids, captions and
        /// options and shows the message label. Otherwise, when dirty, it copies header settings
        /// into the options panel, shows the header and zoom label, and refills through
        /// DisplayDatasetHelper.
        /// </summary>
        protected void DisplayDataset()
        {
            if (m_DatasetToDisplay == null)
            {
                DatasetHeaderVisible = false;
                dataGridView1.Visible = false;
                dataGridView2.Visible = false;
                // Goes through the helper rather than setting Visible directly, so grid 1 is moved
                // back up by the caption's height.
                HideLabelCaptionDGV1();
                labelCaptionDGV2.Visible = false;
                labelCaptionDGV1a.Visible = false;
                LabelMsgsVisible = true;
                m_ViewOptions.Visible = false;
                return;
            }
            if (m_fSomethingHasChanged)
            {
                Jalvanor.Datasets.NBM.CDatasetHeader dsh = m_DatasetToDisplay.DatasetHeader;
                // Shaped probes always display in unit_V, whatever TempUnit the header holds.
                if (dsh.IsShapedProbe)
                {
                    m_ViewOptions.Unit = Jalvanor.Constants.NBM.teNBM.unit_V;
                }
                else
                {
                    m_ViewOptions.Unit = dsh.TempUnit;
                }
                m_ViewOptions.NumberFormat = dsh.TempResultsFormat;
                // GPS columns are offered as yes only when the application setting asks for them
                // and the dataset has GPS. Fillers read this choice back from
                // m_ViewOptions.GPSData.
                if (CApplicationSettings.GPSDataSubDatasetsVisible && dsh.HasGPS)
                {
                    m_ViewOptions.GPSData = Jalvanor.Constants.NBM.teNBM.yes;
                }
                else
                {
                    m_ViewOptions.GPSData = Jalvanor.Constants.NBM.teNBM.no;
                }
                DatasetHeaderVisible = true;
                LabelMsgsVisible = false;
                m_ViewOptions.Visible = true;
                // The red zoom label mirrors the header's TempZoomed flag.
                labelDSZoomed.Visible = dsh.TempZoomed;
                DisplayDatasetHelper();

                // Cleared after the refill, so a second call with nothing new changed does no
                // work.
                m_fSomethingHasChanged = false;
            }
        }
        /// <summary>
        /// Resets both grids and hands off to the filler for the current fine type. Grid heights go
        /// to 0 and rows are cleared first, so each filler starts from an empty grid and sets its
        /// height afresh. Grid 1 is shown and grid 2 hidden by default, and only S1 turns grid 2
        /// on.
        /// </summary>
        private void DisplayDatasetHelper()
        {
            // clear the DataGridViews
            dataGridView1.Height = 0;
            dataGridView2.Height = 0;
            dataGridView1.Rows.Clear();
            dataGridView2.Rows.Clear();

            // set default settings
            dataGridView1.Visible = true;
            dataGridView2.Visible = false;
            // Also undoes the caption shift left by the previous filler, so each filler starts
            // with grid 1 at its caption-less position.
            HideLabelCaptionDGV1();
            labelCaptionDGV2.Visible = false;
            labelCaptionDGV1a.Visible = false;

            // fill DataGridViews
            switch (m_DatasetToDisplay.DatasetHeader.DatasetFineType)
            {
                case Jalvanor.Constants.NBM.teNBM.N1: DisplayDatasetN1(); break;
                case Jalvanor.Constants.NBM.teNBM.XYZ:  DisplayDatasetXYZ(); break;
                case Jalvanor.Constants.NBM.teNBM.MON:  DisplayDatasetMON(); break;
                case Jalvanor.Constants.NBM.teNBM.HST:  DisplayDatasetHST(); break;
                case Jalvanor.Constants.NBM.teNBM.S1:   DisplayDatasetS1(); break;
                case Jalvanor.Constants.NBM.teNBM.T1:   DisplayDatasetT1(); break;
                case Jalvanor.Constants.NBM.teNBM.C1:   DisplayDatasetC1(); break;
                case Jalvanor.Constants.NBM.teNBM.LFM:  DisplayDatasetLFM(); break;
                case Jalvanor.Constants.NBM.teNBM.LF3:  DisplayDatasetLF3(); break;
                case Jalvanor.Constants.NBM.teNBM.LFS:  DisplayDatasetLFS(); break;
                case Jalvanor.Constants.NBM.teNBM.LFST: DisplayDatasetLFST(); break;
                case Jalvanor.Constants.NBM.teNBM.LFT:  DisplayDatasetLFT(); break;
                case Jalvanor.Constants.NBM.teNBM.WPV:  DisplayDatasetWPV(); break;
                // WPH and WPH2 share one filler. The flag says whether the sub-datasets can carry
                // GPS columns: true for WPH, false for WPH2.
                case Jalvanor.Constants.NBM.teNBM.WPH: DisplayDatasetWPH_WPH2(true); break;
                case Jalvanor.Constants.NBM.teNBM.WPH2:  DisplayDatasetWPH_WPH2(false); break;
                // Both DC3 fine types use the same filler.
                case Jalvanor.Constants.NBM.teNBM.DC3:     // DC-3 file
                case Jalvanor.Constants.NBM.teNBM.DC3_SHAPED: // DC-3 file (FFT)
                    DisplayDatasetDC3();
                    break;
                // Both DCT fine types use the same filler.
                case Jalvanor.Constants.NBM.teNBM.DCTD:      // JALVANOR.WPT
                case Jalvanor.Constants.NBM.teNBM.DCT_SHAPED:  // JALVANOR.WPT
                    DisplayDatasetDCT();
                    break;
                // pmaMeas and any unlisted fine type show no values, so grid 1 is hidden again.
                case Jalvanor.Constants.NBM.teNBM.pmaMeas:
                default: dataGridView1.Visible = false; break;
            }
        }
        /// <summary>
        /// Two-column table: row captions left-aligned and values right-aligned. Each row is fitted
        /// to content and then doubled, and the running height starts at the header height. A
        /// warning code of 2 in cell col of ColWarnings paints grid column col+1 red, since column
        /// 0 holds the row caption.
        /// </summary>
        private void DisplayDatasetN1()
        {
            int height = dataGridView1.ColumnHeadersHeight, DisplayCols, RowIndex;
            Jalvanor.Datasets.NBM.CDatasetHeaderNOR dsh = (Jalvanor.Datasets.NBM.CDatasetHeaderNOR)m_DatasetToDisplay.DatasetHeader;

            string[] ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsN1(dsh);

            // Setup Columns
            DoColumnHeaderXXX(ref Column101, ColumnCaptions[0], 100, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref Column102, ColumnCaptions[1], 110, DataGridViewContentAlignment.MiddleRight);
            // Hides every numbered column from index 2 up to, but not including, the last column.
            // With 10 columns (nine numbered plus ColumnEmpty1), n is 9, so indices 2..8 are
            // hidden and ColumnEmpty1 stays visible to fill the width.
            for (int i = 2, n = dataGridView1.ColumnCount - 1; i < n; i++)
            {   
                dataGridView1.Columns[i].Visible = false;
            }

            // Add values
            byte[][] ColWarnings;
            string[][] Values = CValuesHelpers.GetColumnValueStringsN1(dsh, out ColWarnings);
            // ColWarnings is indexed by the same row as Values, so the helper must return one
            // warning array per value row.
            for (int row = 0; row < Values.GetLength(0); row++)
            {
                RowIndex = dataGridView1.Rows.Add(Values[row]);
                dataGridView1.AutoResizeRow(RowIndex);
                // Example: a row fitted to 17 px becomes 34 px, and 34 is what gets added to the
                // running height.
                dataGridView1.Rows[RowIndex].Height = 2 * dataGridView1.Rows[RowIndex].Height;
                height += dataGridView1.Rows[RowIndex].Height;

                for (int col = 0; col < ColWarnings[row].Length; col++)
                {
                    if (ColWarnings[row][col] == 2)
                    {
                        dataGridView1[col + 1, RowIndex].Style.ForeColor = System.Drawing.Color.Red;
                    }
                }
            }
            // Set height of the DataGridView and its location
            SetDGV1ToMaxPossibleHeight(height);
        }
        /// <summary>
        /// Same layout as N1 with six columns: one caption column and five right-aligned value
        /// columns. Indices 6..8 are hidden, rows are doubled in height, and warnings shift one
        /// column right.
        /// </summary>
        private void DisplayDatasetXYZ()
        {
            int height = dataGridView1.ColumnHeadersHeight, DisplayCols, RowIndex;
            Jalvanor.Datasets.NBM.CDatasetHeaderXYZ dsh = (Jalvanor.Datasets.NBM.CDatasetHeaderXYZ)m_DatasetToDisplay.DatasetHeader;

            string[] ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsXYZ(dsh);

            // Setup Columns
            DoColumnHeaderXXX(ref Column101, ColumnCaptions[0], 100, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref Column102, ColumnCaptions[1], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column103, ColumnCaptions[2], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column104, ColumnCaptions[3], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column105, ColumnCaptions[4], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column106, ColumnCaptions[5], 110, DataGridViewContentAlignment.MiddleRight);
            // Starts hiding at 6 because columns 0..5 were just set up. ColumnEmpty1 at the last
            // index is never touched.
            for (int i = 6, n = dataGridView1.ColumnCount - 1; i < n; i++)
            {   
                dataGridView1.Columns[i].Visible = false;
            }

            byte[][] ColWarnings;
            string[][] Values = CValuesHelpers.GetColumnValueStringsXYZ(dsh, out ColWarnings);
            for (int row = 0; row < Values.GetLength(0); row++)
            {
                RowIndex = dataGridView1.Rows.Add(Values[row]);
                dataGridView1.AutoResizeRow(RowIndex);
                dataGridView1.Rows[RowIndex].Height = 2 * dataGridView1.Rows[RowIndex].Height;
                height += dataGridView1.Rows[RowIndex].Height;

                for (int col = 0; col < ColWarnings[row].Length; col++)
                {
                    if (ColWarnings[row][col] == 2)
                    {
                        dataGridView1[col + 1, RowIndex].Style.ForeColor = System.Drawing.Color.Red;
                    }
                }
            }
            // Set height of the DataGridView and its location
            SetDGV1ToMaxPossibleHeight(height);
        }
        /// <summary>
        /// Same doubled-row layout with five columns. Its captions come from CValuesHelpers without
        /// the header, and only the values use it. Indices 5..8 are hidden.
        /// </summary>
        private void DisplayDatasetMON()
        {
            int height = dataGridView1.ColumnHeadersHeight, DisplayCols, RowIndex;
            Jalvanor.Datasets.NBM.CDatasetHeaderMON dsh = (Jalvanor.Datasets.NBM.CDatasetHeaderMON)m_DatasetToDisplay.DatasetHeader;

            string[] ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsMON();

            // Setup Columns
            DoColumnHeaderXXX(ref Column101, ColumnCaptions[0], 100, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref Column102, ColumnCaptions[1], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column103, ColumnCaptions[2], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column104, ColumnCaptions[3], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column105, ColumnCaptions[4], 110, DataGridViewContentAlignment.MiddleRight);
            for (int i = 5, n = dataGridView1.ColumnCount - 1; i < n; i++)
            {   
                dataGridView1.Columns[i].Visible = false;
            }

            byte[][] ColWarnings;
            string[][] Values = CValuesHelpers.GetColumnValueStringsMON(dsh, out ColWarnings);
            for (int row = 0; row < Values.GetLength(0); row++)
            {
                RowIndex = dataGridView1.Rows.Add(Values[row]);
                dataGridView1.AutoResizeRow(RowIndex);
                dataGridView1.Rows[RowIndex].Height = 2 * dataGridView1.Rows[RowIndex].Height;
                height += dataGridView1.Rows[RowIndex].Height;

                for (int col = 0; col < ColWarnings[row].Length; col++)
                {
                    if (ColWarnings[row][col] == 2)
                    {
                        dataGridView1[col + 1, RowIndex].Style.ForeColor = System.Drawing.Color.Red;
                    }
                }
            }
            // Set height of the DataGridView and its location
            SetDGV1ToMaxPossibleHeight(height);
        }
        /// <summary>
        /// One row per sub-dataset under a caption that counts sub-datasets. Three leading columns
        /// come first, then one 130 px value column when TempGraphResultsDisplay is rbw_rbw,
        /// otherwise three 110 px ones, then optional GPS columns. Warnings start at grid column 3,
        /// after the leading columns.
        /// </summary>
        private void DisplayDatasetHST()
        {
            int height = dataGridView1.ColumnHeadersHeight, DisplayCols, RowIndex, RowHeight;
            bool GPSDataVisible = (m_ViewOptions.GPSData == Jalvanor.Constants.NBM.teNBM.yes);
            
            Jalvanor.Datasets.NBM.CDatasetHeaderHST dsh = (Jalvanor.Datasets.NBM.CDatasetHeaderHST)m_DatasetToDisplay.DatasetHeader;
            
            labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionHST(dsh, m_DatasetToDisplay.SubDatasets.Count);
            // The caption is shown before sizing, so grid 1 has already moved down when
            // SetDGV1ToMaxPossibleHeight measures room from its top.
            ShowLabelCaptionDVG1();

            // Setup Columns
            int ColIndex = 0;
            string[] ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsHST(dsh, GPSDataVisible);
            // Arguments are evaluated left to right, so the column slot uses ColIndex before the
            // caption's ColIndex++ increments it. Column i therefore always gets caption i.
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 50, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 160, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 40, DataGridViewContentAlignment.MiddleCenter);
            if (dsh.TempGraphResultsDisplay == Jalvanor.Constants.NBM.teNBM.rbw_rbw)
            {
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 130, DataGridViewContentAlignment.MiddleRight);
            }
            else
            {
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 110, DataGridViewContentAlignment.MiddleRight);
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 110, DataGridViewContentAlignment.MiddleRight);
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 110, DataGridViewContentAlignment.MiddleRight);
            }
            // GPS adds latitude-longitude style columns, plus a third when the altitude is valid.
            // Example: rbw_rbw with GPS and altitude gives 3+1+3 = 7 columns, so the loop below
            // hides indices 7 and 8.
            if (GPSDataVisible)
            {
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                if (dsh.HasValidGPSAltitude)
                {
                    DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                }
            }
            // ColIndex now equals the number of columns set up, so hiding starts right after the
            // last one used.
            for (int i = ColIndex, n = dataGridView1.ColumnCount - 1; i < n; i++)
            {
                dataGridView1.Columns[i].Visible = false;
            }

            // Add Value
            byte[][] ColWarnings;
            // The same GPS choice goes to the value helper, so each row's cell count matches the
            // visible columns.
            string[][] Values = CValuesHelpers.GetColumnValueStringsHST(dsh, m_DatasetToDisplay.SubDatasets, out ColWarnings, GPSDataVisible);
            // -1 marks that no row has been measured yet. The first row's fitted height is then
            // reused for every row, so N rows add N times that height.
            RowHeight = -1;
            for (int row = 0; row < Values.GetLength(0); row++)
            {
                RowIndex = dataGridView1.Rows.Add(Values[row]);
                if (RowHeight < 0)
                {
                    RowHeight = AutoRowHeightHelper(RowIndex, dataGridView1);
                }
                height += RowHeight;

                for (int col = 0; col < ColWarnings[row].Length; col++)
                {
                    if (ColWarnings[row][col] == 2)
                    {
                        dataGridView1[col + 3, RowIndex].Style.ForeColor = System.Drawing.Color.Red;
                    }
                }
            }
            // Set height of the DataGridView and its location
            SetDGV1ToMaxPossibleHeight(height);
        }
        /// <summary>
        /// Sets up three columns, plus two or three GPS columns, on whichever grid and column set
        /// the caller passes. It hides the rest up to the empty column and adds that grid's header
        /// height to the caller's running total.
        /// </summary>
        private void DisplayDatasetS1ColumnHeadersHelper(Jalvanor.Datasets.NBM.CDatasetHeaderSPA dshSPA, ref DataGridView dgv,
                                                   ref DataGridViewTextBoxColumn col1, ref DataGridViewTextBoxColumn col2, 
                                                   ref DataGridViewTextBoxColumn col3, ref DataGridViewTextBoxColumn col4, 
                                                   ref DataGridViewTextBoxColumn col5, ref DataGridViewTextBoxColumn col6,
                                                   bool GPSDataVisible, ref int height)
        {
            int DisplayCols;
            string[] ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsS1(dshSPA, GPSDataVisible);
            DoColumnHeaderXXX(ref col1, ColumnCaptions[0], 50, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref col2, ColumnCaptions[1], 160, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref col3, ColumnCaptions[2], 110, DataGridViewContentAlignment.MiddleRight);
            DisplayCols = 3;
            if (GPSDataVisible)
            {
                DoColumnHeaderXXX(ref col4, ColumnCaptions[3], 95, DataGridViewContentAlignment.MiddleRight);
                DoColumnHeaderXXX(ref col5, ColumnCaptions[4], 95, DataGridViewContentAlignment.MiddleRight);
                DisplayCols = 5;
                if (dshSPA.HasValidGPSAltitude)
                {
                    DoColumnHeaderXXX(ref col6, ColumnCaptions[5], 95, DataGridViewContentAlignment.MiddleRight);
                    DisplayCols = 6;
                }
            }
            for (int i = DisplayCols, n = dgv.ColumnCount - 1; i < n; i++)
            {   
                dgv.Columns[i].Visible = false;
            }
            // Callers start their height at 0 and rely on this line to include the header.
            height += dgv.ColumnHeadersHeight;
        }
        /// <summary>
        /// Splits the sub-datasets across two grids. Row 0 of the values goes into grid 1 without
        /// GPS columns. Any further rows go into grid 2, with GPS columns if the option is on. Grid
        /// 1 is sized before grid 2 is placed, because grid 2's position is taken from grid 1's
        /// bottom.
        /// </summary>
        private void DisplayDatasetS1()
        {
            int height1 = 0, height2 = 0, RowIndex;
            bool GPSDataVisible = (m_ViewOptions.GPSData == Jalvanor.Constants.NBM.teNBM.yes);
            Jalvanor.Datasets.NBM.CDatasetHeaderSPA dshSPA = (Jalvanor.Datasets.NBM.CDatasetHeaderSPA)m_DatasetToDisplay.DatasetHeader;

            // Add Values
            byte[][] ColWarnings;
            // Values[0] is read below without a length check, so this helper must return at least
            // one row.
            string[][] Values = CValuesHelpers.GetColumnValueStringsS1(dshSPA, m_DatasetToDisplay.SubDatasets,
                                                                       out ColWarnings, GPSDataVisible);

            // Prepare dataGridView 1 and sub-datasets table caption
            DisplayDatasetS1ColumnHeadersHelper(dshSPA, ref dataGridView1,
                ref Column101, ref Column102, ref Column103, ref Column104, ref Column105, ref Column106, false,
                ref height1);

            // Insert 1st entry of dataset into dataGridView1
            RowIndex = dataGridView1.Rows.Add(Values[0]);
            // Grid 1 holds a single row here, so it is fitted but not doubled.
            dataGridView1.AutoResizeRow(RowIndex);
            height1 += dataGridView1.Rows[RowIndex].Height;
            // Only the first warning entry of row 0 is checked. It maps to grid column 2, the
            // value column after the two leading columns.
            if (ColWarnings[0][0] == 2)
            {
                dataGridView1[2, RowIndex].Style.ForeColor = System.Drawing.Color.Red;
            }
            // Shown before sizing, so the room below grid 1 is measured from its shifted position.
            ShowLabelCaptionDVG1();
            SetDGV1ToMaxPossibleHeight(height1);

            // A single value row means there are no further sub-datasets. Grid 2 and its caption
            // then stay hidden, and grid 1's caption uses the variant for that case.
            if (Values.Length == 1)
            {
                // there are no remaining sub-datasets
                labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionS1_1(false);
            }
            else
            {
                // set captions
                labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionS1_1(true);
                labelCaptionDGV2.Text = CValuesHelpers.GetTableCaptionS1_2();

                // Prepare dataGridView 2
                DisplayDatasetS1ColumnHeadersHelper(dshSPA, ref dataGridView2,
                    ref Column201, ref Column202, ref Column203, ref Column204, ref Column205, ref Column206, GPSDataVisible,
                    ref height2);

                // Add remaining sub-datasets
                int RowHeight = -1;
                // Starts at row 1, since row 0 is already in grid 1. Warning codes for these rows
                // map to grid column col+2.
                for (int row = 1; row < Values.GetLength(0); row++)
                {
                    RowIndex = dataGridView2.Rows.Add(Values[row]);
                    if (RowHeight < 0)
                    {
                        RowHeight = AutoRowHeightHelper(RowIndex, dataGridView2);
                    }
                    height2 += RowHeight;

                    for (int col = 0; col < ColWarnings[row].Length; col++)
                    {
                        if (ColWarnings[row][col] == 2)
                        {
                            dataGridView2[col + 2, RowIndex].Style.ForeColor = System.Drawing.Color.Red;
                        }
                    }
                }

                // Make DataGridView 2 visible
                dataGridView2.Visible = true;
                labelCaptionDGV2.Visible = true;

                // Set height of the DataGridView 2 and its location
                SetDGV2ToMaxPossibleHeightLocation(height2);
            }
        }
        /// <summary>
        /// Same column scheme as HST: three leading columns, then one or three value columns
        /// depending on rbw_rbw, then optional GPS columns, with warnings at grid column col+3. It
        /// adds Refresh calls so the header and the first rows appear while long tables are still
        /// filling.
        /// </summary>
        private void DisplayDatasetT1()
        {
            int height = dataGridView1.ColumnHeadersHeight, DisplayCols, RowIndex, RowHeight;
            bool GPSDataVisible = (m_ViewOptions.GPSData == Jalvanor.Constants.NBM.teNBM.yes);
            
            Jalvanor.Datasets.NBM.CDatasetHeaderTIM dsh = (Jalvanor.Datasets.NBM.CDatasetHeaderTIM)m_DatasetToDisplay.DatasetHeader;

            labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionTIM(dsh, m_DatasetToDisplay.SubDatasets.Count);
            ShowLabelCaptionDVG1();

            // Prepare dataGridView 1
            int ColIndex = 0;
            string[] ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsT1(dsh, GPSDataVisible);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 50, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 160, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 40, DataGridViewContentAlignment.MiddleCenter);
            if (dsh.TempGraphResultsDisplay == Jalvanor.Constants.NBM.teNBM.rbw_rbw)
            {
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 130, DataGridViewContentAlignment.MiddleRight);
            }
            else
            {
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 110, DataGridViewContentAlignment.MiddleRight);
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 110, DataGridViewContentAlignment.MiddleRight);
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 110, DataGridViewContentAlignment.MiddleRight);
            }
            if (GPSDataVisible)
            {
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                if (dsh.HasValidGPSAltitude)
                {
                    DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                }
            }
            for (int i = ColIndex, n = dataGridView1.ColumnCount - 1; i < n; i++)
            {
                dataGridView1.Columns[i].Visible = false;
            }

            // Repaints the control after the column setup and before rows are added.
            Refresh();

            // Add Values
            byte[][] ColWarnings;
            string[][] Values = CValuesHelpers.GetColumnValueStringsT1(dsh, m_DatasetToDisplay.SubDatasets, out ColWarnings,
                                                                       GPSDataVisible);
            RowHeight = -1;
            for (int row = 0; row < Values.GetLength(0); row++)
            {
                RowIndex = dataGridView1.Rows.Add(Values[row]);
                if (RowHeight < 0)
                {
                    RowHeight = AutoRowHeightHelper(RowIndex, dataGridView1);
                }
                height += RowHeight;

                for (int col = 0; col < ColWarnings[row].Length; col++)
                {
                    if (ColWarnings[row][col] == 2)
                    {
                        dataGridView1[col + 3, RowIndex].Style.ForeColor = System.Drawing.Color.Red;
                    }
                }

                // After the row with index 300, the grid is sized and repainted once, so the first
                // rows show before the loop finishes. The final size is set again after the loop.
                if (row == 300)
                {
                    // Set height of the DataGridView and its location
                    SetDGV1ToMaxPossibleHeight(height);
                    dataGridView1.Refresh();
                }
            }
            // Set height of the DataGridView and its location
            SetDGV1ToMaxPossibleHeight(height);
        }
        /// <summary>
        /// Column set depends on two switches. A time column (70 px, centred) appears only when
        /// StoreRange is single, and GPS columns follow it or take its place. Example: time plus
        /// GPS with altitude gives 3+1+3 = 7 columns. Without time, GPS without altitude gives 3+2
        /// = 5.
        /// </summary>
        private void DisplayDatasetC1()
        {
            int height = dataGridView1.ColumnHeadersHeight, DisplayCols, RowIndex, RowHeight;
            bool TimeVisible, GPSAltVisible, GPSDataVisible = (m_ViewOptions.GPSData == Jalvanor.Constants.NBM.teNBM.yes);
            Jalvanor.Datasets.NBM.CDatasetHeaderCON dsh = (Jalvanor.Datasets.NBM.CDatasetHeaderCON)m_DatasetToDisplay.DatasetHeader;
            
            TimeVisible = (dsh.StoreRange == Jalvanor.Constants.NBM.teNBM.single);

            labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionC1(dsh);
            ShowLabelCaptionDVG1();
            // The second caption's text is set each time, but it is positioned and shown only when
            // the time column exists.
            labelCaptionDGV1a.Text = CValuesHelpers.GetTableCaptionC1a();

            // Setup Columns
            string[] ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsC1(dsh, TimeVisible, GPSDataVisible);
            DoColumnHeaderXXX(ref Column101, ColumnCaptions[0], 50, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref Column102, ColumnCaptions[1], 160, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref Column103, ColumnCaptions[2], 110, DataGridViewContentAlignment.MiddleRight);
            DisplayCols = 3;
            if (TimeVisible)
            {
                DoColumnHeaderXXX(ref Column104, ColumnCaptions[3], 70, DataGridViewContentAlignment.MiddleCenter);
                DisplayCols = 4;
                if (GPSDataVisible)
                {
                    DoColumnHeaderXXX(ref Column105, ColumnCaptions[4], 95, DataGridViewContentAlignment.MiddleRight);
                    DoColumnHeaderXXX(ref Column106, ColumnCaptions[5], 95, DataGridViewContentAlignment.MiddleRight);
                    DisplayCols = 6;
                    if (dsh.HasValidGPSAltitude)
                    {
                        DoColumnHeaderXXX(ref Column107, ColumnCaptions[6], 95, DataGridViewContentAlignment.MiddleRight);
                        DisplayCols = 7;
                    }
                }
            }
            else
            {
                if (GPSDataVisible)
                {
                    DoColumnHeaderXXX(ref Column104, ColumnCaptions[3], 95, DataGridViewContentAlignment.MiddleRight);
                    DoColumnHeaderXXX(ref Column105, ColumnCaptions[4], 95, DataGridViewContentAlignment.MiddleRight);
                    DisplayCols = 5;
                    if (dsh.HasValidGPSAltitude)
                    {
                        DoColumnHeaderXXX(ref Column106, ColumnCaptions[5], 95, DataGridViewContentAlignment.MiddleRight);
                        DisplayCols = 6;
                    }
                }
            }
            for (int i = DisplayCols, n = dataGridView1.ColumnCount - 1; i < n; i++)
            {
                dataGridView1.Columns[i].Visible = false;
            }
            
            // Places the second caption over the fourth column: grid left plus the first three
            // column widths. For example, with the grid at X 24 and columns of 50, 160 and 110 px,
            // it starts at 344.
            if (TimeVisible)
            {
                // Align labelCaptionDGV1a to clipper column title
                int Offset = dataGridView1.Location.X + Column101.Width + Column102.Width + Column103.Width;
                labelCaptionDGV1a.Location = new System.Drawing.Point(Offset, labelCaptionDGV1a.Location.Y);
                labelCaptionDGV1a.Visible = true;
            }

            Refresh();

            // Add Values
            byte[][] ColWarnings;
            string[][] Values = CValuesHelpers.GetColumnValueStringsC1(dsh, m_DatasetToDisplay.SubDatasets, TimeVisible, out ColWarnings,
                                                                       GPSDataVisible);
            // DisplayCols is reused from here on as a row counter for the intermediate repaint
            // below.
            DisplayCols = 0;
            RowHeight = -1;
            for (int row = 0; row < Values.GetLength(0); row++)
            {
                RowIndex = dataGridView1.Rows.Add(Values[row]);
                if (RowHeight < 0)
                {
                    RowHeight = AutoRowHeightHelper(RowIndex, dataGridView1);
                }
                height += RowHeight;

                for (int col = 0; col < ColWarnings[row].Length; col++)
                {
                    if (ColWarnings[row][col] == 2)
                    {
                        // Warning codes for these rows map to grid column col+2.
                        dataGridView1[col + 2, RowIndex].Style.ForeColor = System.Drawing.Color.Red;
                    }
                }

                DisplayCols++;
                // Once 300 rows have been added, the grid is sized and repainted once so early
                // rows become visible, then the final size is applied after the loop.
                if (DisplayCols == 300)
                {
                    // Set height of the DataGridView and its location
                    SetDGV1ToMaxPossibleHeight(height);
                    dataGridView1.Refresh();
                }
            }
            // Set height of the DataGridView and its location
            SetDGV1ToMaxPossibleHeight(height);
        }
        /// <summary>
        /// Seven-column table filled with doubled row heights. DisplayCols doubles as the caption
        /// index and ends at 7, so only indices 7 and 8 are hidden. Warnings map to grid column
        /// col+1.
        /// </summary>
        private void DisplayDatasetLFM()
        {
            int height = dataGridView1.ColumnHeadersHeight, DisplayCols, RowIndex;
            Jalvanor.Datasets.NBM.CDatasetHeaderLFM dsh = (Jalvanor.Datasets.NBM.CDatasetHeaderLFM)m_DatasetToDisplay.DatasetHeader;

            DisplayCols = 0;
            string[] ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsLFM(dsh);
            DoColumnHeaderXXX(ref Column101, ColumnCaptions[DisplayCols++], 100, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref Column102, ColumnCaptions[DisplayCols++], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column103, ColumnCaptions[DisplayCols++], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column104, ColumnCaptions[DisplayCols++], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column105, ColumnCaptions[DisplayCols++], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column106, ColumnCaptions[DisplayCols++], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column107, ColumnCaptions[DisplayCols++], 110, DataGridViewContentAlignment.MiddleRight);
            for (int i = DisplayCols, n = dataGridView1.ColumnCount - 1; i < n; i++)
            {   
                dataGridView1.Columns[i].Visible = false;
            }

            byte[][] ColWarnings;
            string[][] Values = CValuesHelpers.GetColumnValueStringsLFM(dsh, out ColWarnings);
            for (int row = 0; row < Values.GetLength(0); row++)
            {
                RowIndex = dataGridView1.Rows.Add(Values[row]);
                dataGridView1.AutoResizeRow(RowIndex);
                dataGridView1.Rows[RowIndex].Height = 2 * dataGridView1.Rows[RowIndex].Height;
                height += dataGridView1.Rows[RowIndex].Height;

                for (int col = 0; col < ColWarnings[row].Length; col++)
                {
                    if (ColWarnings[row][col] == 2)
                    {
                        dataGridView1[col + 1, RowIndex].Style.ForeColor = System.Drawing.Color.Red;
                    }
                }
            }
            // Set height of the DataGridView and its location
            SetDGV1ToMaxPossibleHeight(height);
        }
        /// <summary>
        /// Same seven-column, doubled-row layout as LFM, with captions and values from the LF3
        /// helpers.
        /// </summary>
        private void DisplayDatasetLF3()
        {
            int height = dataGridView1.ColumnHeadersHeight, DisplayCols, RowIndex;
            Jalvanor.Datasets.NBM.CDatasetHeaderLF3 dsh = (Jalvanor.Datasets.NBM.CDatasetHeaderLF3)m_DatasetToDisplay.DatasetHeader;

            DisplayCols = 0;
            string[] ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsLF3(dsh);
            DoColumnHeaderXXX(ref Column101, ColumnCaptions[DisplayCols++], 100, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref Column102, ColumnCaptions[DisplayCols++], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column103, ColumnCaptions[DisplayCols++], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column104, ColumnCaptions[DisplayCols++], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column105, ColumnCaptions[DisplayCols++], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column106, ColumnCaptions[DisplayCols++], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column107, ColumnCaptions[DisplayCols++], 110, DataGridViewContentAlignment.MiddleRight);
            for (int i = DisplayCols, n = dataGridView1.ColumnCount - 1; i < n; i++)
            {   
                dataGridView1.Columns[i].Visible = false;
            }

            byte[][] ColWarnings;
            string[][] Values = CValuesHelpers.GetColumnValueStringsLF3(dsh, out ColWarnings);
            for (int row = 0; row < Values.GetLength(0); row++)
            {
                RowIndex = dataGridView1.Rows.Add(Values[row]);
                dataGridView1.AutoResizeRow(RowIndex);
                dataGridView1.Rows[RowIndex].Height = 2 * dataGridView1.Rows[RowIndex].Height;
                height += dataGridView1.Rows[RowIndex].Height;

                for (int col = 0; col < ColWarnings[row].Length; col++)
                {
                    if (ColWarnings[row][col] == 2)
                    {
                        dataGridView1[col + 1, RowIndex].Style.ForeColor = System.Drawing.Color.Red;
                    }
                }
            }
            // Set height of the DataGridView and its location
            SetDGV1ToMaxPossibleHeight(height);
        }
        /// <summary>
        /// One row per sub-dataset under a caption. GPSDataVisible is fixed to false, so only the
        /// three leading columns are used whatever the GPS option says. Warnings map to grid column
        /// col+2.
        /// </summary>
        private void DisplayDatasetLFS()
        {
            int height = dataGridView1.ColumnHeadersHeight, DisplayCols, RowIndex, RowHeight;
            bool GPSDataVisible = false;
            Jalvanor.Datasets.NBM.CDatasetHeaderLFS dsh = (Jalvanor.Datasets.NBM.CDatasetHeaderLFS)m_DatasetToDisplay.DatasetHeader;

            labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionLFS(dsh, m_DatasetToDisplay.SubDatasets.Count);
            ShowLabelCaptionDVG1();

            // Setup Columns
            int ColIndex = 0;
            string[] ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsLFS(dsh, GPSDataVisible);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 50, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 160, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 110, DataGridViewContentAlignment.MiddleRight);
            // With GPSDataVisible fixed at false, this branch does not run, and columns 3..8 are
            // hidden.
            if (GPSDataVisible)
            {
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                if (dsh.HasValidGPSAltitude)
                {
                    DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                }
            }
            for (int i = ColIndex, n = dataGridView1.ColumnCount - 1; i < n; i++)
            {
                dataGridView1.Columns[i].Visible = false;
            }

            // Add Values
            byte[][] ColWarnings;
            string[][] Values = CValuesHelpers.GetColumnValueStringsLFS(dsh, m_DatasetToDisplay.SubDatasets,
                                                                       out ColWarnings, GPSDataVisible);
            RowHeight = -1;
            for (int row = 0; row < Values.GetLength(0); row++)
            {
                RowIndex = dataGridView1.Rows.Add(Values[row]);
                if (RowHeight < 0)
                {
                    RowHeight = AutoRowHeightHelper(RowIndex, dataGridView1);
                }
                height += RowHeight;

                for (int col = 0; col < ColWarnings[row].Length; col++)
                {
                    if (ColWarnings[row][col] == 2)
                    {
                        dataGridView1[col + 2, RowIndex].Style.ForeColor = System.Drawing.Color.Red;
                    }
                }
            }
            // Set height of the DataGridView and its location
            SetDGV1ToMaxPossibleHeight(height);
        }
        /// <summary>
        /// Same three-column scheme as LFS, also with GPS fixed off. This filler colours no cells,
        /// and the warning array returned by the helper is not read.
        /// </summary>
        private void DisplayDatasetLFST()
        {
            int height = dataGridView1.ColumnHeadersHeight, DisplayCols, RowIndex, RowHeight;
            bool GPSDataVisible = false;
            Jalvanor.Datasets.NBM.CDatasetHeaderLFST dsh = (Jalvanor.Datasets.NBM.CDatasetHeaderLFST)m_DatasetToDisplay.DatasetHeader;

            labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionLFST(dsh, m_DatasetToDisplay.SubDatasets.Count);
            ShowLabelCaptionDVG1();

            // Setup Columns
            int ColIndex = 0;
            string[] ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsLFST(dsh, GPSDataVisible);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 50, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 160, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 110, DataGridViewContentAlignment.MiddleRight);
            if (GPSDataVisible)
            {
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                if (dsh.HasValidGPSAltitude)
                {
                    DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                }
            }
            for (int i = ColIndex, n = dataGridView1.ColumnCount - 1; i < n; i++)
            {
                dataGridView1.Columns[i].Visible = false;
            }

            // Add Values
            byte[][] ColWarnings;
            string[][] Values = CValuesHelpers.GetColumnValueStringsLFST(dsh, m_DatasetToDisplay.SubDatasets,
                                                                        out ColWarnings, GPSDataVisible);
            RowHeight = -1;
            for (int row = 0; row < Values.GetLength(0); row++)
            {
                RowIndex = dataGridView1.Rows.Add(Values[row]);
                if (RowHeight < 0)
                {
                    RowHeight = AutoRowHeightHelper(RowIndex, dataGridView1);
                }
                height += RowHeight;
            }
            // Set height of the DataGridView and its location
            SetDGV1ToMaxPossibleHeight(height);
        }
        /// <summary>
        /// Four columns: two leading columns and two value columns, plus GPS columns when the
        /// option is yes. Row height is measured once, and warning codes map to grid column col+2.
        /// </summary>
        private void DisplayDatasetLFT()
        {
            int height = dataGridView1.ColumnHeadersHeight, DisplayCols, RowIndex, RowHeight;
            bool GPSDataVisible = (m_ViewOptions.GPSData == Jalvanor.Constants.NBM.teNBM.yes);
            Jalvanor.Datasets.NBM.CDatasetHeaderLFT dsh = (Jalvanor.Datasets.NBM.CDatasetHeaderLFT)m_DatasetToDisplay.DatasetHeader;

            labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionLFT(dsh, m_DatasetToDisplay.SubDatasets.Count);
            ShowLabelCaptionDVG1();

            // Setup Columns
            int ColIndex = 0;
            string[] ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsLFT(dsh, GPSDataVisible);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 50, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 160, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 110, DataGridViewContentAlignment.MiddleRight);
            if (GPSDataVisible)
            {
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                if (dsh.HasValidGPSAltitude)
                {
                    DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                }
            }
            for (int i = ColIndex, n = dataGridView1.ColumnCount - 1; i < n; i++)
            {
                dataGridView1.Columns[i].Visible = false;
            }

            // Add Values
            byte[][] ColWarnings;
            string[][] Values = CValuesHelpers.GetColumnValueStringsLFT(dsh, m_DatasetToDisplay.SubDatasets,
                                                                       out ColWarnings, GPSDataVisible);
            RowHeight = -1;
            for (int row = 0; row < Values.GetLength(0); row++)
            {
                RowIndex = dataGridView1.Rows.Add(Values[row]);
                if (RowHeight < 0)
                {
                    RowHeight = AutoRowHeightHelper(RowIndex, dataGridView1);
                }
                height += RowHeight;

                for (int col = 0; col < ColWarnings[row].Length; col++)
                {
                    if (ColWarnings[row][col] == 2)
                    {
                        dataGridView1[col + 2, RowIndex].Style.ForeColor = System.Drawing.Color.Red;
                    }
                }
            }
            // Set height of the DataGridView and its location
            SetDGV1ToMaxPossibleHeight(height);
        }
        /// <summary>
        /// Four fixed columns under a caption, with the second column left-aligned. Columns 4..8
        /// are hidden, rows are fitted and doubled, and warnings map to grid column col+1.
        /// </summary>
        private void DisplayDatasetWPV()
        {
            int height = dataGridView1.ColumnHeadersHeight, DisplayCols, RowIndex;
            Jalvanor.Datasets.NBM.CDatasetHeaderWPV dsh = (Jalvanor.Datasets.NBM.CDatasetHeaderWPV)m_DatasetToDisplay.DatasetHeader;

            labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionWPV(dsh);
            ShowLabelCaptionDVG1();

            string[] ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsWPV(dsh);

            // Setup Columns
            DoColumnHeaderXXX(ref Column101, ColumnCaptions[0], 100, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref Column102, ColumnCaptions[1], 110, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref Column103, ColumnCaptions[2], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column104, ColumnCaptions[3], 110, DataGridViewContentAlignment.MiddleRight);
            for (int i = 4, n = dataGridView1.ColumnCount - 1; i < n; i++)
            {   
                dataGridView1.Columns[i].Visible = false;
            }

            // Add values
            byte[][] ColWarnings;
            string[][] Values = CValuesHelpers.GetColumnValueStringsWPV(dsh, out ColWarnings);
            for (int row = 0; row < Values.GetLength(0); row++)
            {
                RowIndex = dataGridView1.Rows.Add(Values[row]);
                dataGridView1.AutoResizeRow(RowIndex);
                dataGridView1.Rows[RowIndex].Height = 2 * dataGridView1.Rows[RowIndex].Height;
                height += dataGridView1.Rows[RowIndex].Height;

                for (int col = 0; col < ColWarnings[row].Length; col++)
                {
                    if (ColWarnings[row][col] == 2)
                    {
                        dataGridView1[col + 1, RowIndex].Style.ForeColor = System.Drawing.Color.Red;
                    }
                }
            }
            // Set height of the DataGridView and its location
            SetDGV1ToMaxPossibleHeight(height);
        }
        /// <summary>
        /// Four base columns, plus GPS columns only when the caller says sub-datasets can carry GPS
        /// and the option is yes. The same two flags go to the value helper, so row cell counts
        /// match. Warnings map to grid column col+3.
        /// </summary>
        private void DisplayDatasetWPH_WPH2(bool fSubGPSDataAvailable)
        {
            int height = dataGridView1.ColumnHeadersHeight, DisplayCols, RowIndex, RowHeight;
            bool GPSDataVisible = (m_ViewOptions.GPSData == Jalvanor.Constants.NBM.teNBM.yes);
            Jalvanor.Datasets.NBM.CDatasetHeaderWPH dsh = (Jalvanor.Datasets.NBM.CDatasetHeaderWPH)m_DatasetToDisplay.DatasetHeader;

            labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionWPH(dsh, m_DatasetToDisplay.SubDatasets.Count);
            ShowLabelCaptionDVG1();

            // Setup Columns
            int ColIndex = 0;
            string[] ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsWPH(dsh, GPSDataVisible);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 50, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 160, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 110, DataGridViewContentAlignment.MiddleRight);
            // For WPH2 the flag is false, so GPS columns never appear even when the option is yes.
            if (fSubGPSDataAvailable && GPSDataVisible)
            {
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                if (dsh.HasValidGPSAltitude)
                {
                    DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                }
            }
            for (int i = ColIndex, n = dataGridView1.ColumnCount - 1; i < n; i++)
            {
                dataGridView1.Columns[i].Visible = false;
            }

            // Add Value
            byte[][] ColWarnings;
            string[][] Values = CValuesHelpers.GetColumnValueStringsWPH(dsh, m_DatasetToDisplay.SubDatasets,
                                                                        out ColWarnings, GPSDataVisible, fSubGPSDataAvailable);
            RowHeight = -1;
            for (int row = 0; row < Values.GetLength(0); row++)
            {
                RowIndex = dataGridView1.Rows.Add(Values[row]);
                if (RowHeight < 0)
                {
                    RowHeight = AutoRowHeightHelper(RowIndex, dataGridView1);
                }
                height += RowHeight;

                for (int col = 0; col < ColWarnings[row].Length; col++)
                {
                    if (ColWarnings[row][col] == 2)
                    {
                        dataGridView1[col + 3, RowIndex].Style.ForeColor = System.Drawing.Color.Red;
                    }
                }
            }
            // Set height of the DataGridView and its location
            SetDGV1ToMaxPossibleHeight(height);
        }
        /// <summary>
        /// Eight fixed columns with doubled rows. GPS is passed as false to the value helper. The
        /// hiding loop starts at 8 and stops before the last index, so here it hides nothing.
        /// </summary>
        private void DisplayDatasetDC3()
        {
            int height = dataGridView1.ColumnHeadersHeight, DisplayCols, RowIndex;
            bool GPSDataVisible = false; // for now, there is no GPS function included in DC-3
            Jalvanor.Datasets.NBM.CDatasetHeaderDC3 dsh = (Jalvanor.Datasets.NBM.CDatasetHeaderDC3)(m_DatasetToDisplay.DatasetHeader);

            // Setup Columns
            string[] ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsDC3(dsh);
            DoColumnHeaderXXX(ref Column101, ColumnCaptions[0], 100, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref Column102, ColumnCaptions[1], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column103, ColumnCaptions[2], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column104, ColumnCaptions[3], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column105, ColumnCaptions[4], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column106, ColumnCaptions[5], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column107, ColumnCaptions[6], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref Column108, ColumnCaptions[7], 110, DataGridViewContentAlignment.MiddleRight);
            for (int i = 8, n = dataGridView1.ColumnCount - 1; i < n; i++)
            {
                dataGridView1.Columns[i].Visible = false;
            }

            // Add values
            byte[][] ColWarnings;
            string[][] Values = CValuesHelpers.GetColumnValueStringsDC3(dsh, m_DatasetToDisplay.SubDatasets,
                out ColWarnings, GPSDataVisible);
            for (int row = 0; row < Values.GetLength(0); row++)
            {
                RowIndex = dataGridView1.Rows.Add(Values[row]);
                dataGridView1.AutoResizeRow(RowIndex);
                dataGridView1.Rows[RowIndex].Height = 2 * dataGridView1.Rows[RowIndex].Height;
                height += dataGridView1.Rows[RowIndex].Height;

                for (int col = 0; col < ColWarnings[row].Length; col++)
                {
                    if (ColWarnings[row][col] == 2)
                    {
                        dataGridView1[col + 1, RowIndex].Style.ForeColor = System.Drawing.Color.Red;
                    }
                }
            }
            // Set height of the DataGridView and its location
            SetDGV1ToMaxPossibleHeight(height);
        }

        // JALVANOR.WPT
        private void DisplayDatasetDCT()
        {
            // Five base columns under a caption, plus GPS columns when the option is yes. HasWPS
            // is simply the GPS option. Row height is measured once, and warnings map to grid
            // column col+2.
            int height = dataGridView1.ColumnHeadersHeight, DisplayCols, RowIndex, RowHeight;
            bool HasWPS = (m_ViewOptions.GPSData == Jalvanor.Constants.NBM.teNBM.yes);

            Jalvanor.Datasets.NBM.CDatasetHeaderDCT dsh = (Jalvanor.Datasets.NBM.CDatasetHeaderDCT)(m_DatasetToDisplay.DatasetHeader);

            labelCaptionDGV1.Text = CValuesHelpers.GetTableCaptionDCT(dsh, m_DatasetToDisplay.SubDatasets.Count);
            ShowLabelCaptionDVG1();

            // Setup Columns
            int ColIndex = 0;
            string[] ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsDCT(dsh, HasWPS);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 50, DataGridViewContentAlignment.MiddleLeft);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 160, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 110, DataGridViewContentAlignment.MiddleRight);
            DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 110, DataGridViewContentAlignment.MiddleRight);
            if (HasWPS)
            {
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                if (dsh.HasValidGPSAltitude)
                {
                    DoColumnHeaderXXX(ref m_aDGV1Columns[ColIndex], ColumnCaptions[ColIndex++], 95, DataGridViewContentAlignment.MiddleRight);
                }
            }
            for (int i = ColIndex, n = dataGridView1.ColumnCount - 1; i < n; i++)
            {
                dataGridView1.Columns[i].Visible = false;
            }

            // Add Value
            byte[][] ColWarnings;
            string[][] Values = CValuesHelpers.GetColumnValueStringsDCT(dsh, m_DatasetToDisplay.SubDatasets,
                                                                        out ColWarnings, HasWPS);
            RowHeight = -1;
            for (int row = 0; row < Values.GetLength(0); row++)
            {
                RowIndex = dataGridView1.Rows.Add(Values[row]);
                if (RowHeight < 0)
                {
                    RowHeight = AutoRowHeightHelper(RowIndex, dataGridView1);
                }
                height += RowHeight;

                for (int col = 0; col < ColWarnings[row].Length; col++)
                {
                    if (ColWarnings[row][col] == 2)
                    {
                        dataGridView1[col + 2, RowIndex].Style.ForeColor = System.Drawing.Color.Red;
                    }
                }
            }
            // Set height of the DataGridView and its location
            SetDGV1ToMaxPossibleHeight(height);
        }

        /// <summary>
        /// Writes the chosen unit back into the header's TempUnit and refills at once. It skips
        /// DisplayDataset's dirty check and clears the flag afterwards. When inactive or without a
        /// dataset, it changes nothing.
        /// </summary>
        private void ViewOptions_UnitChanged(object sender, EventArgs e)
        {
            if (m_fActive && m_DatasetToDisplay != null)
            {
                m_DatasetToDisplay.DatasetHeader.TempUnit = m_ViewOptions.Unit;
                DisplayDatasetHelper();

                m_fSomethingHasChanged = false;
            }
        }
        /// <summary>
        /// Same pattern for the number format: it stores TempResultsFormat in the header, refills
        /// and clears the dirty flag.
        /// </summary>
        private void ViewOptions_NumberFormatChanged(object sender, EventArgs e)
        {
            if (m_fActive && m_DatasetToDisplay != null)
            {
                m_DatasetToDisplay.DatasetHeader.TempResultsFormat = m_ViewOptions.NumberFormat;
                DisplayDatasetHelper();

                m_fSomethingHasChanged = false;
            }
        }
        /// <summary>
        /// Always saves the choice in CApplicationSettings, so later datasets start with it, even
        /// when inactive. It refills only when active with a dataset, and leaves the dirty flag as
        /// it is.
        /// </summary>
        private void ViewOptions_GPSDataChanged(object sender, EventArgs e)
        {
            if (m_ViewOptions.GPSData == Jalvanor.Constants.NBM.teNBM.yes)
            {
                CApplicationSettings.GPSDataSubDatasetsVisible = true;
            }
            else
            {
                CApplicationSettings.GPSDataSubDatasetsVisible = false;
            }
            if (m_fActive && m_DatasetToDisplay != null)
            {
                DisplayDatasetHelper();
            }
        }
        /// <summary>
        /// Bound to unit, results-format and X-range changes on the header. It updates the zoom
        /// label and marks the grids dirty. The refill waits for the next DisplayDataset call.
        /// </summary>
        private void HandleMeasValuesChanges(EventArgs e)
        {
            if (m_DatasetToDisplay != null)
            {
                labelDSZoomed.Visible = m_DatasetToDisplay.DatasetHeader.TempZoomed;
            }
            m_fSomethingHasChanged = true;
        }
        /// <summary>
        /// A Y-range change only updates the zoom label and does not mark the grids for refill.
        /// </summary>
        private void HandleYMinMaxChanged(EventArgs e)
        {
            if (m_DatasetToDisplay != null)
            {
                labelDSZoomed.Visible = m_DatasetToDisplay.DatasetHeader.TempZoomed;
            }
        }
        /// <summary>
        /// Marks the grids dirty only if the header's current results display is rbw_rbw, RMS, Peak
        /// or Live. The HST and T1 fillers choose one or three value columns from this value.
        /// </summary>
        private void HandleGraphResultsDisplayChanging(EventArgs e)
        {
            if (m_DatasetToDisplay != null)
            {
                if (m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay == Jalvanor.Constants.NBM.teNBM.rbw_rbw ||
                    m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay == Jalvanor.Constants.NBM.teNBM.RMS ||
                    m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay == Jalvanor.Constants.NBM.teNBM.Peak ||
                    m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay == Jalvanor.Constants.NBM.teNBM.Live)
                {
                    m_fSomethingHasChanged = true;
                }
            }
        }
        /// <summary>
        /// Runs the same test as the changing handler. The grids are marked dirty if the value
        /// passes it at either notification.
        /// </summary>
        private void HandleGraphResultsDisplayChanged(EventArgs e)
        {
            if (m_DatasetToDisplay != null)
            {
                if (m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay == Jalvanor.Constants.NBM.teNBM.rbw_rbw ||
                    m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay == Jalvanor.Constants.NBM.teNBM.RMS ||
                    m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay == Jalvanor.Constants.NBM.teNBM.Peak ||
                    m_DatasetToDisplay.DatasetHeader.TempGraphResultsDisplay == Jalvanor.Constants.NBM.teNBM.Live)
                {
                    m_fSomethingHasChanged = true;
                }
            }
        }
        /// <summary>
        /// Date and time formats appear only in sub-dataset tables and SPA datasets, so only those
        /// mark the grids dirty.
        /// </summary>
        private void HandleDateTimeChanges(EventArgs e)
        {
            if (m_DatasetToDisplay != null)
            {
                if (m_DatasetToDisplay.SubDatasets.Count > 0 ||
                    m_DatasetToDisplay.DatasetHeader.DatasetType == Jalvanor.Constants.NBM.teNBM.SPA)
                {
                    m_fSomethingHasChanged = true;
                }
            }
        }
        /// <summary>
        /// GPS format changes matter only when sub-datasets exist and GPS columns are switched on
        /// in the options.
        /// </summary>
        private void HandleGPSValuesChanges(EventArgs e)
        {
            if (m_DatasetToDisplay != null)
            {
                if (m_DatasetToDisplay.SubDatasets.Count > 0 &&
                    m_ViewOptions.GPSData == Jalvanor.Constants.NBM.teNBM.yes)
                {
                    m_fSomethingHasChanged = true;
                }
            }
        }
        /// <summary>
        /// Keeps the preferred height in step with the horizontal bar: it adds the bar height when
        /// the bar appears and subtracts it when it goes. A bar whose parent is not grid 1 is
        /// counted for grid 2. The flag tells the height setters to assign Height once more.
        /// </summary>
        private void HScrollBar_VisibleChanged(object sender, EventArgs e)
        {
            HScrollBar hscroll = sender as HScrollBar;
            if (hscroll == null)
            {
                return;
            }
            if (hscroll.Visible)
            {
                if (hscroll.Parent == dataGridView1)
                {
                    m_nPreferedDGV1Height += hscroll.Height;
                }
                else
                {
                    m_nPreferedDGV2Height += hscroll.Height;
                }
            }
            else if (hscroll.Parent == dataGridView1)
            {
                m_nPreferedDGV1Height -= hscroll.Height;
            }
            else
            {
                m_nPreferedDGV2Height -= hscroll.Height;
            }
            m_fHScrollBarHasModifiedHeight = true;
        }
        /// <summary>
        /// Stretches the grid's empty last column over whatever width the visible columns leave
        /// free. It returns early for a hidden grid, so callers make a grid visible before sizing
        /// it.
        /// </summary>
        private void dataGridView_SizeChanged(object sender, EventArgs e)
        {
            DataGridView dgv = sender as DataGridView;
            if (dgv == null)
            {
                return;
            }
            if (!dgv.Visible)
            {
                return;
            }
            DataGridViewTextBoxColumn ColumnEmptyX;
            if (dgv == dataGridView1)
            {
                ColumnEmptyX = ColumnEmpty1;
            }
            else
            {
                ColumnEmptyX = ColumnEmpty2;
            }
            // set width of all columns but the rightmost empty column
            int TotalWidth = 0;
            // The sum includes the empty column itself, since it is visible, and the next step
            // removes it.
            for (int i = 0, n = dgv.ColumnCount; i < n; i++)
            {
                if (dgv.Columns[i].Visible)
                {
                    TotalWidth += dgv.Columns[i].Width;
                }
            }
            // Example: grid 1013 px wide with visible columns of 100 and 110 plus an empty column
            // of 200. The total is 410, minus 200 gives 210, and the empty column becomes 1013 −
            // 210 − 3 = 800.
            TotalWidth -= ColumnEmptyX.Width;

            // calculate width of rightmost empty column
            int EmptyColWidth = dgv.Width - TotalWidth - 3;

            // set width of rightmost empty column
            if (EmptyColWidth > 0)
            {
                // A result of zero or less falls back to the column's MinimumWidth, so the column
                // never gets a non-positive width.
                ColumnEmptyX.Width = EmptyColWidth;
            }
            else
            {
                ColumnEmptyX.Width = ColumnEmptyX.MinimumWidth;
            }
        }
        /// <summary>
        /// Applies the stored preferred heights again when the control is resized, so the clamping
        /// in the setters follows the new size. Grid 1 goes first, because grid 2's position is
        /// taken from grid 1's new bottom.
        /// </summary>
        private void TaskViewValuesBase_SizeChanged(object sender, System.EventArgs e)
        {
            if (dataGridView1.Visible)
            {
                SetDGV1ToMaxPossibleHeight(m_nPreferedDGV1Height);
            }
            if (dataGridView2.Visible)
            {
                SetDGV2ToMaxPossibleHeightLocation(m_nPreferedDGV2Height);
            }
        }
    }
}
