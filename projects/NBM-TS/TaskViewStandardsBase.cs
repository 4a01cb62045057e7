/*
 * Provides a base tab view for editing standards, which are lists of E-field and H-field segments.
 * The left grid lists the names of whatever list the Standards property supplies, and selecting
 * one row makes it m_CurrentStnd and fills both segment grids. The label at the top can instead
 * show the device standard in those grids. Buttons add, edit and delete standards and segments,
 * but only while m_fPWEntered is true, and Helper01 re-derives every button's state after each
 * selection change or Enter keystroke. Each edit sets m_fStndsModified and SaveControlEnabled, and
 * Save clears both only after the virtual SaveStandards succeeds.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Security.Cryptography;
using System.Text;
using System.Windows.Forms;

using Jalvanor.Standard.NBM;

using DevComponents.DotNetBar;

namespace Jalvanor.NBM_TS
{
	public class TaskViewStandardsBase : TaskViewConfigBase
	{
		// Member-Variablen
		protected CStandardSRM m_UserStndDevice;
		/// <summary>
		/// Selected-row count of the standards grid, refreshed on every SelectionChanged of that
		/// grid.
		/// </summary>
		protected int m_nCountSelectedStandards;
		/// <summary>
		/// Static, so every instance of this view and its subclasses shares the same list; it is
		/// passed to the new-standard wizard together with the user list.
		/// </summary>
		protected static List<CStandardSRM> m_lSafetyStandards;
		protected static List<CStandardSRM> m_lUserStandards;

		/// <summary>
		/// Standard whose segments fill the E and H grids; null when zero or several rows are
		/// selected, or it points at m_UserStndDevice while the device label is selected.
		/// </summary>
		protected CStandardSRM m_CurrentStnd;

		/// <summary>
		/// Unsaved-changes flag, read by BecomeInactive. Some handlers set it directly, not through
		/// StndsModified, so their changes count even without m_fPWEntered.
		/// </summary>
		private bool m_fStndsModified;

		/// <summary>
		/// Sliding buffer of the last characters typed into the standards grid, holding at most 25;
		/// it is cleared after each Enter.
		/// </summary>
		private List<char> m_alEnteredChars = new List<char>();
		/// <summary>
		/// 16 bytes, the length of an MD5 digest. It is replaced in dataGridViewStandards_KeyPress
		/// each time Enter is pressed.
		/// </summary>
		protected byte[] m_md5 = new byte[16];
		
		private System.ComponentModel.IContainer components;
		private Panel panelMain;
		private DataGridView dataGridViewStandards;
		private Label labelStandards;
		private Panel panelLeft;
		private Panel panelRight;
		private Panel panelRightTop;
		private Panel panelRightBottom;
		private Label labelHField;
		private DataGridView dataGridViewHField;
		private DataGridViewTextBoxColumn ColumnHFreq;
		private DataGridViewTextBoxColumn ColumnHValue;
		private DataGridViewTextBoxColumn ColumnHSteep;
		private DataGridViewTextBoxColumn ColumnEFreq;
		private DataGridViewTextBoxColumn ColumnEValue;
		private DataGridViewTextBoxColumn ColumnESteep;
		private Label labelEField;
		private DataGridView dataGridViewEField;
		private ButtonX buttonStndsEditE;
		private ButtonX buttonStndsNewE;
		private ButtonX buttonStndsNewH;
		private ButtonX buttonStndsEditH;
		private ButtonX buttonDeleteStnd;
		private ButtonX buttonAddStnd;
		private ButtonX buttonEditStnd;
		private DataGridViewTextBoxColumn ColumnStandards01;
		private ButtonX buttonStndsGraphE;
		private ButtonX buttonStndsGraphH;
		private Panel panelLeftBottom;
		private Panel panelLeftTop;
		private Label labelUserStndDevice;
		private Label labelUserStndDeviceValue;
		private ButtonX buttonStndsDelH;
		private ButtonX buttonStndsDelE;
		private ButtonX buttonCopyUserStndDevice;

		// Konstruktion/Destruktion 
		public TaskViewStandardsBase() : base()
		{
			// Formular zu Ende initialisieren
			InitializeComponent();

			// ColumnStandards01 Breite einstellen
			this.ColumnStandards01.Width = this.dataGridViewStandards.Width;
		}
		
		
		// Methoden (vor allem public und protected)
		/// <summary>
		/// So lange eine implementierende Klasse nicht beim Überschreiben der Eigenschaft <see cref="m_fPWEntered"/> 
		/// für echte Kennwort-Prüfung sorgt, ist sie immer unzugänglich
		/// </summary>
		protected virtual bool m_fPWEntered
		{
			// Base answer is false, so all add/edit/delete buttons stay hidden and Delete keys are
			// ignored unless a subclass overrides this.
			get { return false; }
		}
		public override void BecomeActive()
		{
			// Liste aller Sicherheitsstandards holen und sortieren
			TaskViewStandardsSafety.CreateSafetyStndsList();

			// Liste der im Modul geladenen Standards holen und sortieren
			TaskViewStandardsUser.CreateUserStndsList();

			// Buttons laden/speichern
			this.SaveControlEnabled = this.StndsModified;
			// Only the save button follows the change state; opening is never offered from this
			// view.
			this.OpenControlEnabled = false;

			// Dgv füllen
			FillDGVStandards();

			// Hilfsfunktion benutzen
			Helper01();

		}
		/// <summary>
		/// Returns true, allowing the switch, when nothing is unsaved or the user answers Yes. A No
		/// answer keeps this view active.
		/// </summary>
		public override bool BecomeInactive()
		{
			System.Windows.Forms.DialogResult dlgRes = System.Windows.Forms.DialogResult.Yes;

			// Wenn die Standards verändert wurden und nicht gespeichert wurden, fragen wir ob gewechselt werden soll
			if (m_fStndsModified)
				dlgRes = YesNoBox.ShowDialog(
					CDictionary.GetDictionaryEntry("StndsNotSavedQuestion"),
					CDictionary.GetDictionaryEntry("MainFormTitle"));


			// Entweder die geänderten Standards wurde gespeichert, oder nicht
			// Wenn nicht, sind this.Standards weiterhin anders als in Device...anwurscht!
			// Egal ob Ja oder Nein, wir lassen erstmal den Reiter wechseln
			if (dlgRes == System.Windows.Forms.DialogResult.Yes)
				return true;
			// Reached only when unsaved changes exist and the user answered something other than
			// Yes.
			return false;
		}

		/// <summary>
		/// Recomputes Enabled and Visible of every button from m_fPWEntered and the selected-row
		/// counts of the three grids. Visibility depends only on m_fPWEntered, while Enabled also
		/// needs a suitable selection.
		/// </summary>
		private void Helper01()
		{
			// normale Anzahl Reihen ist in den Grids ist 0, oder 1, aber Testweise...,
			int nCUR = this.dataGridViewStandards.Rows.GetRowCount(System.Windows.Forms.DataGridViewElementStates.Selected);
			// Counts are read fresh from the grids rather than from m_nCountSelectedStandards, so
			// calls from the E/H grid handlers see current values.
			int nCUR_EField = this.dataGridViewEField.Rows.GetRowCount(System.Windows.Forms.DataGridViewElementStates.Selected);
			int nCUR_HField = this.dataGridViewHField.Rows.GetRowCount(System.Windows.Forms.DataGridViewElementStates.Selected);

			// Button "Add"
			this.buttonAddStnd.Enabled = this.m_fPWEntered;
			this.buttonAddStnd.Visible = this.m_fPWEntered;
			// Button "Edit"
			this.buttonEditStnd.Enabled = 
				this.m_fPWEntered && (nCUR == 1);
			this.buttonEditStnd.Visible = this.m_fPWEntered;
			// Button "Delete"
			this.buttonDeleteStnd.Enabled = 
				this.m_fPWEntered && (nCUR >= 1);
			this.buttonDeleteStnd.Visible = this.m_fPWEntered;


			// New segments need exactly one selected standard, but this is not restricted for the
			// device standard, unlike the edit and delete segment buttons below.
			this.buttonStndsNewE.Enabled = this.m_fPWEntered && (nCUR == 1);
			this.buttonStndsNewE.Visible = this.m_fPWEntered;
			this.buttonStndsEditE.Enabled = 
				m_fPWEntered && (nCUR_EField == 1) && (m_CurrentStnd != this.m_UserStndDevice);
			this.buttonStndsEditE.Visible = this.m_fPWEntered;
			this.buttonStndsDelE.Enabled = 
				m_fPWEntered && (nCUR_EField >= 1) && (m_CurrentStnd != this.m_UserStndDevice);
			this.buttonStndsDelE.Visible = this.m_fPWEntered;
			
			// Graph buttons ignore m_fPWEntered; they only need at least one segment row to draw.
			this.buttonStndsGraphE.Enabled = (this.dataGridViewEField.Rows.Count >= 1);

			this.buttonStndsNewH.Enabled = this.m_fPWEntered && (nCUR == 1);
			this.buttonStndsNewH.Visible = this.m_fPWEntered;
			this.buttonStndsEditH.Enabled = 
				this.m_fPWEntered && (nCUR_HField == 1) && (m_CurrentStnd != this.m_UserStndDevice);
			this.buttonStndsEditH.Visible = this.m_fPWEntered;
			this.buttonStndsDelH.Enabled = 
				this.m_fPWEntered && (nCUR_HField >= 1) && (m_CurrentStnd != this.m_UserStndDevice);
			this.buttonStndsDelH.Visible = this.m_fPWEntered;

			this.buttonStndsGraphH.Enabled = (this.dataGridViewHField.Rows.Count >= 1);
		}
		/// <summary>
		/// Reads every caption from CDictionary. Some controls use their own Name as the key,
		/// others fixed keys, and the E and H buttons reuse the standard-level keys.
		/// </summary>
		private void AssignMultilingualTexts()
		{
			// labelStandards
			this.labelStandards.Text = CDictionary.GetDictionaryEntry(this.labelStandards.Name);

			// labelUserStandard
			this.labelUserStndDevice.Text = CDictionary.GetDictionaryEntry(this.labelUserStndDevice.Name);

			// buttonAddStnd
			this.buttonAddStnd.Text = CDictionary.GetDictionaryEntry("buttonAddStnd");
			// buttonEditStnd
			this.buttonEditStnd.Text = CDictionary.GetDictionaryEntry("buttonEditStnd");
			// buttonDeleteStnd
			this.buttonDeleteStnd.Text = CDictionary.GetDictionaryEntry("buttonDeleteStnd");

			// buttonCopyUserStndDevice
			this.buttonCopyUserStndDevice.Tooltip = CDictionary.GetDictionaryEntry(
				this.buttonCopyUserStndDevice.Name);

			// labelEField
			this.labelEField.Text = CDictionary.GetDictionaryEntry("labelStndsEField01");
			// ColumnEFreq
			this.ColumnEFreq.HeaderText = CDictionary.GetDictionaryEntry("ColumnStndsEFreq");
			// ColumnEValue
			this.ColumnEValue.HeaderText = CDictionary.GetDictionaryEntry("ColumnStndsEValue");
			// ColumnESteep
			this.ColumnESteep.HeaderText = CDictionary.GetDictionaryEntry("ColumnStndsESteep");

			// buttonStndsEditE
			this.buttonStndsEditE.Text = CDictionary.GetDictionaryEntry("buttonEditStnd");
			// buttonStndsNewE
			this.buttonStndsNewE.Text = CDictionary.GetDictionaryEntry("buttonAddStnd");
			// buttonStndsDelE
			this.buttonStndsDelE.Text = CDictionary.GetDictionaryEntry("buttonDeleteStnd");
			
			// buttonStndsGraphE
			this.buttonStndsGraphE.Text = CDictionary.GetDictionaryEntry("buttonStndGraph");


			// labelHField
			this.labelHField.Text = CDictionary.GetDictionaryEntry("labelStndsHField01");
			// ColumnHFreq
			this.ColumnHFreq.HeaderText = CDictionary.GetDictionaryEntry("ColumnStndsHFreq");
			// ColumnHValue
			this.ColumnHValue.HeaderText = CDictionary.GetDictionaryEntry("ColumnStndsHValue");
			// ColumnHSteep
			this.ColumnHSteep.HeaderText = CDictionary.GetDictionaryEntry("ColumnStndsHSteep");

			// buttonStndsEditH
			this.buttonStndsEditH.Text = CDictionary.GetDictionaryEntry("buttonEditStnd");
			// buttonStndsNewH
			this.buttonStndsNewH.Text = CDictionary.GetDictionaryEntry("buttonAddStnd");
			// buttonStndsDelH
			this.buttonStndsDelH.Text = CDictionary.GetDictionaryEntry("buttonDeleteStnd");
			
			// buttonStndsGraphH
			this.buttonStndsGraphH.Text = CDictionary.GetDictionaryEntry("buttonStndGraph");


		}
		/// <summary>
		/// Im Property Getter dies überschreiben um die richtige Standard-Liste anzuliefern
		/// </summary>
		protected virtual List<CStandardSRM> Standards
		{
			// Base returns null; FillDGVStandards then leaves the grid empty. The add, delete and
			// copy handlers write into this list, so subclasses must return a real list for them.
			get { return null; }
		}
		protected bool PanelLeftTopVisible
		{
			get { return this.panelLeftTop.Visible; }
			set { this.panelLeftTop.Visible = value; }
		}
		protected string LabelUserStndDeviceText
		{
			get { return this.labelUserStndDeviceValue.Text; }
			set { this.labelUserStndDeviceValue.Text = value; }
		}
		/// <summary>
		/// Wenn auf dem labelUserStndDeviceValue InBenutzung geklickt wird, ist der Standard von m_UserStndDevice
		/// in der Standard-Parameterliste befindlich. Hier (Schalter) in Dialog, der das anzeigt
		/// </summary>
		protected bool LabelUserStndDeviceSelected
		{
			// The selection state is kept only as the label's back colour: LightGray means
			// selected.
			get { return (this.labelUserStndDeviceValue.BackColor == Color.LightGray); }
			set
			{
				if (value)
				{
					// The colour is set first so the getter reports selected even while the
					// following steps run.
					this.labelUserStndDeviceValue.BackColor = Color.LightGray;
					// dataGridViewStandards abwählen
					this.dataGridViewStandards.ClearSelection();

					// m_CurrenStnd verbiegen
					this.m_CurrentStnd = m_UserStndDevice;
					// Dgvs füllen
					FillDGVsFields();
				}
				else
				{
					// Deselecting restores the view's own back colour and empties both segment
					// grids and their headings, but leaves m_CurrentStnd unchanged.
					this.labelUserStndDeviceValue.BackColor = this.BackColor;
					this.labelEField.Text = CDictionary.GetDictionaryEntry("labelStndsEField01");
					this.labelHField.Text = CDictionary.GetDictionaryEntry("labelStndsHField01");
					this.dataGridViewEField.Rows.Clear();
					this.dataGridViewHField.Rows.Clear();
				}
			}
		}


		/// <summary>
		/// virtuell, um implementierende Klassen zu zwingen die eigenen Klassenmember erstmal mit in diesen Dialog 
		/// einzuklinken
		/// </summary>
		protected virtual void RegisterToEvents()
		{
		}
		/// <summary>
		/// Damit der Dialog von jederlei Implementierung anders gehandhabt werden kann, verwenden wir hier eine virtuelle Methode, 
		/// die nur in der implementierenden Klasse passende Funktionalität umgesetzt wird
		/// </summary>
		protected virtual void EnDisableSendToDeviceControl()
		{
		}
		/// <summary>
		/// Rebuilds the name grid from Standards in list order, so row index i corresponds to
		/// Standards[i]. The selection and delete handlers rely on that.
		/// </summary>
		protected void FillDGVStandards()
		{
			this.dataGridViewStandards.Rows.Clear();
			if (this.Standards != null)
			{
				foreach (CStandardSRM oneStandard in this.Standards)
				{
					this.dataGridViewStandards.Rows.Add(new object[]{oneStandard.StandardName});
				}
			}
		}
		/// <summary>
		/// true, wenn m_fStndsModified und m_fPWEntered gesetzt sind
		/// </summary>
		private bool StndsModified
		{
			// Getter needs both flags, so without m_fPWEntered BecomeActive never enables saving.
			// The setter is ignored entirely without m_fPWEntered.
			get { return (m_fPWEntered && m_fStndsModified); }
			set
			{
				if (m_fPWEntered)
				{
					m_fStndsModified = value;
					this.SaveControlEnabled = value;
				}
			}
		}
		/// <summary>
		/// Requires m_CurrentStnd to be non-null. The heading becomes the dictionary text followed
		/// by the E stop frequency.
		/// </summary>
		private void FillDGVEField()
		{
			// Kennung (nur in deutsch!?) Grenzfrequenz
			this.dataGridViewEField.Rows.Clear();
			this.labelEField.Text = CDictionary.GetDictionaryEntry("labelStndsEField02");
			this.labelEField.Text += CSharedObjects.FreqToVariableTriadString(this.m_CurrentStnd.EStopFrequency);

			// Rows are added in segment order, so grid row i is segment i; the edit and delete
			// handlers use the grid index as the segment index.
			for (int iSeg = 0; iSeg < m_CurrentStnd.EFieldSegmentsCount; iSeg++)
			{
				CStandardSegment oStndSeg = m_CurrentStnd.GetEFieldSegment(iSeg);
				string strFreq = CSharedObjects.FreqToVariableTriadString(oStndSeg.Frequency);
				string strValue = CSharedObjects.TriadValueToString((double)oStndSeg.Value, 
					Constants.NBM.teNBM.DT_E, Constants.NBM.teNBM.VT_A, Constants.NBM.teNBM.MT_PEAK);
				string strSteep = oStndSeg.Steepness.ToString(CSharedObjects.NumberFormatInfo);
				dataGridViewEField.Rows.Add(new object[] {strFreq, strValue, strSteep});
			}
		}
		/// <summary>
		/// Same as FillDGVEField, but for the H segments and H stop frequency of m_CurrentStnd.
		/// </summary>
		private void FillDGVHField()
		{
			// Kennung (nur in deutsch!?) Grenzfrequenz
			this.dataGridViewHField.Rows.Clear();
			this.labelHField.Text = CDictionary.GetDictionaryEntry("labelStndsHField02");
			this.labelHField.Text += CSharedObjects.FreqToVariableTriadString(this.m_CurrentStnd.HStopFrequency);

			for (int iSeg = 0; iSeg < m_CurrentStnd.HFieldSegmentsCount; iSeg++)
			{
				CStandardSegment oStndSeg = m_CurrentStnd.GetHFieldSegment(iSeg);
				string strFreq = CSharedObjects.FreqToVariableTriadString(oStndSeg.Frequency);
				string strValue = CSharedObjects.TriadValueToString((double)oStndSeg.Value, 
					Constants.NBM.teNBM.DT_E, Constants.NBM.teNBM.VT_A, Constants.NBM.teNBM.MT_PEAK);
				string strSteep = oStndSeg.Steepness.ToString(CSharedObjects.NumberFormatInfo);
				dataGridViewHField.Rows.Add(new object[] { strFreq, strValue, strSteep });
			}
		}
		/// <summary>
		/// Both refills need m_CurrentStnd to be non-null; the callers set it before calling.
		/// </summary>
		private void FillDGVsFields()
		{
			FillDGVEField();
			FillDGVHField();
		}

		// Events
		protected override void OnLoad(EventArgs e)
		{
			// In the designer no dictionary or event wiring is done, only the base layout.
			if (this.DesignMode)
				return;

			AssignMultilingualTexts();

			// Subclass hook runs after the texts are set and before the base load logic.
			RegisterToEvents();
        
			base.OnLoad(e);
		}

		/// <summary>
		/// Keeps the E area at half the left panel's height, with the H area filling the rest.
		/// Example: a left panel of 457 px gives an E panel of 228 px.
		/// </summary>
		private void panelMain_SizeChanged(object sender, EventArgs e)
		{
			// panelRightTop ist halb so hoch, wie panelLeft
			int hTemp = this.panelLeft.Height / 2;
			this.panelRightTop.Height = hTemp;
		}

		/// <summary>
		/// Shared by both segment grids. Integer division spreads the width over the three columns;
		/// 428 px gives 142 each, leaving 2 px unused.
		/// </summary>
		private void dataGridViewFields_SizeChanged(object sender, EventArgs e)
		{
			System.Windows.Forms.DataGridView dgvSender = sender as System.Windows.Forms.DataGridView;
			if (dgvSender == null)
				return;

			// 3 Spalten, teile die Breite gleichmäßig auf
			int widthTemp = dgvSender.Width / 3;
			for (int iColumn = 0; iColumn < 3; iColumn++)
				dgvSender.Columns[iColumn].Width = widthTemp;
		}

		/// <summary>
		/// Keeps m_CurrentStnd and the segment grids in step with the name grid. It also runs when
		/// ClearSelection or a programmatic row selection changes the selection.
		/// </summary>
		private void dataGridViewStandards_SelectionChanged(object sender, EventArgs e)
		{
			int nCUR = 0;
			nCUR = this.dataGridViewStandards.Rows.GetRowCount(System.Windows.Forms.DataGridViewElementStates.Selected);
			this.m_nCountSelectedStandards = nCUR;

			// Selecting any standard row cancels device-label mode, which empties the segment
			// grids before they may be refilled below.
			if (nCUR >= 1)
				// falls jemand auf labelUserStndDeviceValue geklickt hat und nun Nutzerstandards klicken will
				this.LabelUserStndDeviceSelected = false;
						
			bool fCheckStndList;
			int idxSel;
			if (nCUR == 1)
			{
				idxSel = this.dataGridViewStandards.Rows.GetFirstRow(System.Windows.Forms.DataGridViewElementStates.Selected);
				// Row indices at or beyond Standards.Count have no entry in Standards, so no
				// current standard is set for them.
				if (idxSel < this.Standards.Count)
				{
					m_CurrentStnd = this.Standards[idxSel];
					fCheckStndList = true;
				}
				else
				{
					// wenn ein Sicherheitsstandard gewählt wurde, ist die folgende Zeile aktiv
					m_CurrentStnd = null;
					fCheckStndList = false;
				}
			}
			else
			{
				m_CurrentStnd = null;
				fCheckStndList = false;
			}

			// Exactly one valid row fills the grids from m_CurrentStnd. Anything else resets them
			// to empty with the default headings.
			if (fCheckStndList)
				FillDGVsFields();
			else
			{
				this.dataGridViewEField.Rows.Clear();
				this.dataGridViewHField.Rows.Clear();
				this.labelEField.Text = CDictionary.GetDictionaryEntry("labelStndsEField01");
				this.labelHField.Text = CDictionary.GetDictionaryEntry("labelStndsHField01");
			}

			// Subclass hook runs before Helper01, with m_CurrentStnd already updated.
			EnDisableSendToDeviceControl();

			Helper01();
		}

		private void dataGridViewEField_SelectionChanged(object sender, EventArgs e)
		{	
			Helper01();
		}

		private void dataGridViewHField_SelectionChanged(object sender, EventArgs e)
		{	
			Helper01();
		}
		
		/// <summary>
		/// Shared by the E and H New buttons: the sender decides which segment list receives the
		/// new segment. The Enabled test also stops clicks on a greyed-out button.
		/// </summary>
		private void buttonStndsNewSeg_Click(object sender, EventArgs e)
		{
			if ( ((sender != buttonStndsNewE) && (sender != buttonStndsNewH))	// nicht von mir
				||															// oder
				!((sender as ButtonX).Enabled))								// angegraut
				return;

			CStandardSegment newStndSeg = new CStandardSegment();
			if (StndEditSegmentBox.ShowDialog(StndEditSegmentBox.teMode.NEW, ref newStndSeg) == System.Windows.Forms.DialogResult.OK)
			{
				if (sender == buttonStndsNewE)
				{
					this.m_CurrentStnd.AddEFieldSegment(newStndSeg);
					// Sorting after adding and then refilling keeps grid row i equal to segment i,
					// which the edit and delete handlers depend on.
					this.m_CurrentStnd.SortEFieldSegments();
					FillDGVEField();
				}
				else
				{
					this.m_CurrentStnd.AddHFieldSegment(newStndSeg);
					this.m_CurrentStnd.SortHFieldSegments();
					FillDGVHField();
				}
				// Goes through StndsModified, so the change is only flagged when m_fPWEntered is
				// true.
				this.StndsModified = true;
			}
		}

		private void buttonStndsEditE_Click(object sender, EventArgs e)
		{
			// First selected row index doubles as the segment index, because FillDGVEField added
			// rows in segment order. The segment is passed by ref to the dialog for editing.
			int idx = this.dataGridViewEField.Rows.GetFirstRow(System.Windows.Forms.DataGridViewElementStates.Selected);
			CStandardSegment aStndSeg = this.m_CurrentStnd.GetEFieldSegment(idx);
			if (StndEditSegmentBox.ShowDialog(StndEditSegmentBox.teMode.EDIT, ref aStndSeg) == System.Windows.Forms.DialogResult.OK)
			{
				// Re-sorted after editing because the dialog may have changed a value that decides
				// the segment's position.
				this.m_CurrentStnd.SortEFieldSegments();
				FillDGVEField();
				this.StndsModified = true;
			}
		}
		private void buttonStndsEditH_Click(object sender, EventArgs e)
		{
			int idx = this.dataGridViewHField.Rows.GetFirstRow(System.Windows.Forms.DataGridViewElementStates.Selected);
			CStandardSegment aStndSeg = this.m_CurrentStnd.GetHFieldSegment(idx);
			if (StndEditSegmentBox.ShowDialog(StndEditSegmentBox.teMode.EDIT, ref aStndSeg) == System.Windows.Forms.DialogResult.OK)
			{
				this.m_CurrentStnd.SortHFieldSegments();
				FillDGVHField();
				this.StndsModified = true;
			}
		}

		/// <summary>
		/// Shared by the E and H delete buttons. Removes the selected segments from m_CurrentStnd,
		/// then the matching grid rows.
		/// </summary>
		private void buttonStndsDelSeg_Click(object sender, EventArgs e)
		{
			if ((sender != buttonStndsDelE) && (sender != buttonStndsDelH))	// nicht von mir
				return;

			// Sicherheitsabfrage
			if (YesNoBox.ShowDialog(CDictionary.GetDictionaryEntry("DelSegmentsQuestion"),
				   CDictionary.GetDictionaryEntry("MainFormTitle"),
				   YesNoBox.teDefaultButton.BUTTON_YES) != System.Windows.Forms.DialogResult.Yes)
				return;


			System.Windows.Forms.DataGridViewSelectedRowCollection selectedRows;
			if (sender == buttonStndsDelE)
				selectedRows = this.dataGridViewEField.SelectedRows;
			else
				selectedRows = this.dataGridViewHField.SelectedRows;

			// 1. umgekehrt die aktuellen Segmente löschen
			List<int> lIdxSel = new List<int>();
			for (int i = 0; i < selectedRows.Count; i++)
				lIdxSel.Add(selectedRows[i].Index);
			// Indices are removed in descending order so each removal leaves the lower indices
			// still valid. Example: selected rows 3 and 1 are sorted to [1,3], reversed to [3,1],
			// and segment 3 goes before segment 1.
			lIdxSel.Sort();
			lIdxSel.Reverse();
			for (int i = 0; i < lIdxSel.Count; i++)
			{
				if (sender == buttonStndsDelE)
					this.m_CurrentStnd.RemoveEFieldSegmentAt(lIdxSel[i]);
				else
					this.m_CurrentStnd.RemoveHFieldSegmentAt(lIdxSel[i]);

			}
			// 2. Tabelleneinträge anschließend löschen
			for (int i = 0; i < selectedRows.Count; i++)
			{
				if (sender == buttonStndsDelE)
					this.dataGridViewEField.Rows.Remove(selectedRows[i]);
				else
					this.dataGridViewHField.Rows.Remove(selectedRows[i]);

			}

			// andere Aktionen
			this.SaveControlEnabled = true;
			// Sets the flag directly, unlike the New and Edit handlers that go through
			// StndsModified.
			this.m_fStndsModified = true;
		}

		/// <summary>
		/// A double-click on a data cell acts like the matching Edit button, but only when Helper01
		/// has enabled it, so the same permission rules apply.
		/// </summary>
		private void dataGridViewFields_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
		{
			// hier geht es nur nach Mausdoppelklick, trotzdem bzw. deshalb überprüfen wir nochmal unseren Status
			if ( ((sender != this.dataGridViewEField) && (sender != this.dataGridViewHField))	// nicht von mir
				|| (e.ColumnIndex < 0)															// oder
				|| (e.RowIndex < 0))															// nicht in einer Zelle mit Daten
				return;


			// Wenns im EField war, im EField editieren, sonst im HField
			if (sender == this.dataGridViewEField)
			{
				if (buttonStndsEditE.Enabled)
					buttonStndsEditE.PerformClick();
			}
			else
			{
				if (buttonStndsEditH.Enabled)
					buttonStndsEditH.PerformClick();
			}
		}
		/// <summary>
		/// A plain click always selects device-label mode. A Ctrl+click toggles it, and deselecting
		/// empties the segment grids.
		/// </summary>
		private void labelUserStndDeviceValue_Click(object sender, EventArgs e)
		{
			if (Control.ModifierKeys == Keys.Control)
				// Strg gedrückt? -> Beibehalten des abgewählten oder angewählten Zustands
				this.LabelUserStndDeviceSelected = !this.LabelUserStndDeviceSelected;
			else
				this.LabelUserStndDeviceSelected = true;
		}
		/// <summary>
		/// Enter is marked handled only once characters have been collected, so the grid's own
		/// Enter handling is suppressed then. Handled without SuppressKeyPress still lets KeyPress
		/// receive the Return that triggers the hash.
		/// </summary>
		private void dataGridViewStandards_KeyDown(object sender, KeyEventArgs e)
		{
			switch (e.KeyCode)
			{
				case Keys.Return:
					// Enter nur abfangen, wenn bereits Zeichen eingegeben wurden
					if (this.m_alEnteredChars.Count == 0)
						break;

					e.Handled = true;
					break;

				case Keys.Delete:
					// Delete only forwards to the button when it is usable, so the confirmation
					// prompt in the button handler still applies.
					if ((this.m_fPWEntered) && (this.buttonDeleteStnd.Enabled))
					{
						e.Handled = true;
						buttonDeleteStnd.PerformClick();
					}
					break;
			}
		}
		/// <summary>
		/// Eingegebene Zeichen sammeln und bei Enter daraus den Hash berechnen
		/// </summary>
		private void dataGridViewStandards_KeyPress(object sender, KeyPressEventArgs e)
		{
			// On Return, the buffered characters are encoded as UTF-16 (two bytes each) and hashed
			// with MD5 into m_md5. Helper01 then rereads m_fPWEntered, and the buffer is cleared.
			// With an empty buffer the hash is taken over zero bytes.
			if (e.KeyChar == (char)(Keys.Return))
			{
				// Die MD5-Berechnung arbeitet mit einer Byte-Folge, in die das Unicode-Zeichen übersetzt wird
				char[] achEntered = m_alEnteredChars.ToArray();
				byte[] abToHash = Encoding.Unicode.GetBytes(achEntered);

				// MD5-Berechnung (ist hinreichend schnell)
				MD5CryptoServiceProvider md5Provider = new MD5CryptoServiceProvider();
				m_md5 = md5Provider.ComputeHash(abToHash);
				md5Provider.Clear();
				
				// Button state is refreshed right after m_md5 changes, so an override of
				// m_fPWEntered that depends on it takes effect immediately.
				Helper01();

				// Return Taste
				m_alEnteredChars.Clear();
			}
			else
			{
				// Zeichen abfüllen
				this.m_alEnteredChars.Add(e.KeyChar);

				// Länge überprüfen
				// Anzahl 25 ist pingelich ausgezählt. Zumindest das Endsequenz-Ergebnis wird anders, wenn ein Zeichen mehr berücksichtigt wird
				if (this.m_alEnteredChars.Count > 25)
					m_alEnteredChars.RemoveAt(0);

			}
		}

		/// <summary>
		/// Delete in the E grid triggers the E delete button only when m_fPWEntered and that button
		/// is enabled.
		/// </summary>
		private void dataGridViewEField_KeyDown(object sender, KeyEventArgs e)
		{
			switch (e.KeyCode)
			{
				case Keys.Delete:
					if ((this.m_fPWEntered) && (this.buttonStndsDelE.Enabled))
					{
						e.Handled = true;
						buttonStndsDelE.PerformClick();
					}
					break;
			}
		}
		/// <summary>
		/// Delete in the H grid triggers the H delete button under the same conditions.
		/// </summary>
		private void dataGridViewHField_KeyDown(object sender, KeyEventArgs e)
		{
			switch (e.KeyCode)
			{
				case Keys.Delete:
					if ((this.m_fPWEntered) && (this.buttonStndsDelH.Enabled))
					{
						e.Handled = true;
						buttonStndsDelH.PerformClick();
					}
					break;
			}
		}

		/// <summary>
		/// Passed unchanged to both standard wizards; subclasses can override it.
		/// </summary>
		protected virtual bool PrefixUser
		{get { return true; } }
		/// <summary>
		/// Neuen Standard erzeugen
		/// </summary>
		private void buttonAddStnd_Click(object sender, EventArgs e)
		{
			// Standard erzeugen
			object[] oRet = Wizard.ShowWizard(CDictionary.GetDictionaryEntry("WizardNewStandardCaption"),
				new WSNewStndMode(),
				new object[] { m_lSafetyStandards, m_lUserStandards, PrefixUser });

			//Für den Fall, dass auf Abbruch geklickt wird...
			if (oRet == null || oRet.Length == 0)
				return;

			// Ergebnis in Standard-Liste einpassen
			CStandardSRM stndNew = oRet[0] as CStandardSRM;
			// A wizard result whose first element is not a CStandardSRM is ignored without any
			// change.
			if (stndNew != null)
			{
				// in die entsprechende Liste einpflegen
				this.Standards.Add(stndNew);

				// Tabelle füllen
				int idxRowNew = this.dataGridViewStandards.Rows.Add(new object[] { stndNew.StandardName });

				// geändert
				this.m_fStndsModified = true;
				this.SaveControlEnabled = true;

				// neuen Standard anwählen
				this.dataGridViewStandards.ClearSelection();
				// Selecting the new row raises SelectionChanged, which makes it m_CurrentStnd and
				// fills its segment grids. This holds because the row was appended at the same
				// index it got in Standards.
				this.dataGridViewStandards.Rows[idxRowNew].Selected = true;
			}
		}
		private void buttonEditStnd_Click(object sender, EventArgs e)
		{
			// Sicherheitsprüfung
			if (this.dataGridViewStandards.Rows.GetRowCount(System.Windows.Forms.DataGridViewElementStates.Selected) != 1)
				return;

			// Standard editieren
			int idx = this.dataGridViewStandards.Rows.GetFirstRow(System.Windows.Forms.DataGridViewElementStates.Selected);
			
			// The wizard receives m_CurrentStnd. SelectionChanged guarantees this matches the
			// single selected row, because the guard above required exactly one row.
			object[] oRet = Wizard.ShowWizard(CDictionary.GetDictionaryEntry("WizardEditStandardCaption"),
				new WSNewStndEditExisting(),
				new object[] { null, null, PrefixUser, m_CurrentStnd });


			//Für den Fall, dass auf Abbruch geklickt wird...
			if (oRet == null || oRet.Length == 0)
				return;

			// Ergebnis in Standard-Liste einpassen
			bool fModified = false;
			try
			{
				// Only the same object coming back counts as a change. A failing cast is swallowed
				// and leaves fModified false.
				if (this.m_CurrentStnd == (CStandardSRM)oRet[0])
					fModified = true;
			}
			catch
			{ }

			if (fModified)
			{
				// in der Tabelle eintragen
				//  Name in Tabelle ändern.
				this.dataGridViewStandards[0, idx].Value = this.m_CurrentStnd.StandardName;

				// neu: Dgvs füllen
				FillDGVsFields();

				// geändert
				this.m_fStndsModified = true;
				this.SaveControlEnabled = true;
			}
		}
		/// <summary>
		/// Marks the selected entries as null first, then removes every null, so row indices stay
		/// valid while marking. Example: rows 0 and 2 of [A,B,C,D] give [null,B,null,D] and then
		/// [B,D].
		/// </summary>
		private void buttonDeleteStnd_Click(object sender, EventArgs e)
		{
			System.Windows.Forms.DataGridViewSelectedRowCollection selStndRows = this.dataGridViewStandards.SelectedRows;

			// Sicherheitsabfrage
			if (YesNoBox.ShowDialog(CDictionary.GetDictionaryEntry("DelStandardsQuestion"),
				   CDictionary.GetDictionaryEntry("MainFormTitle"),
				   YesNoBox.teDefaultButton.BUTTON_YES) != System.Windows.Forms.DialogResult.Yes)
				return;

			// 1. unerwünschte Standards löschen
			for (int idxRow = 0; idxRow < selStndRows.Count; idxRow++)
			{
				// Index lookup depends on grid row i mirroring Standards[i], as FillDGVStandards
				// built it.
				this.Standards[selStndRows[idxRow].Index] = null;
			}
			int idxStnd = 0;
			for (idxStnd = Standards.IndexOf(null);
				idxStnd >= 0;
				idxStnd = Standards.IndexOf(null))
			{
				Standards.RemoveAt(idxStnd);
			}


			
			// 2. Tabelleneinträge anschließend löschen
			for (int idxRow = 0; idxRow < selStndRows.Count; idxRow++)
			{
				// Grid rows are removed after the list is compacted, so both end up in the same
				// order.
				this.dataGridViewStandards.Rows.Remove(selStndRows[idxRow]);
			}

			// andere Aktionen
			this.SaveControlEnabled = true;
			this.m_fStndsModified = true;
		}
		private void buttonCopyUserStndDevice_Click(object sender, EventArgs e)
		{
			if (this.m_UserStndDevice != null)
			{
				// Appends a new CStandardSRM built from the device standard and shows it as the
				// last row, keeping the list and grid indices aligned.
				this.Standards.Add(new CStandardSRM(this.m_UserStndDevice));
				this.dataGridViewStandards.Rows.Add(new object[] {this.m_UserStndDevice.StandardName});
				this.SaveControlEnabled = true;
				this.m_fStndsModified = true;
			}
		}
		/// <summary>
		/// Called by Save; the base does nothing. An exception thrown here keeps the changes
		/// flagged as unsaved.
		/// </summary>
		protected virtual void SaveStandards()
		{
		}
		public override void Save()
		{
			// Nothing is saved unless the save button is currently enabled.
			if (this.SaveControlEnabled)
			{
				try
				{
					this.SaveStandards();
				}
				catch (Exception e)
				{
					// not saved: the standards stay marked as changed
					OKBox.ShowDialog(e.Message, CDictionary.GetDictionaryEntry("MainFormTitle"), OKBox.teIcon.ERROR);
					return;
				}
				// Flags are cleared only after SaveStandards returned without throwing.
				this.SaveControlEnabled = false;
				m_fStndsModified = false;
			}
		}

		/// <summary>
		/// Opens the graph dialog for the current standard, passing 1 for the E button and 2 for
		/// the H button.
		/// </summary>
		private void buttonStndsGraph_Click(object sender, EventArgs e)
		{
			if (this.m_CurrentStnd != null)
			{
				string strDialogTitle = CDictionary.GetDictionaryEntry("MainFormTitle");
				if (sender == buttonStndsGraphE)
					StndGraphBox.ShowDialog(this.m_CurrentStnd, strDialogTitle, 1);
				else if (sender == buttonStndsGraphH)
					StndGraphBox.ShowDialog(this.m_CurrentStnd, strDialogTitle, 2);
			}
		}



		// Komponenten-generierter Code

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// The designer container is disposed only on an explicit Dispose, not from the
			// finalizer.
			if( disposing && (components != null) )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Vom Komponenten-Designer generierter Code

		/// <summary> 
		/// Erforderliche Methode für die Designerunterstützung. 
		/// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
		/// </summary>
		private void InitializeComponent()
		{
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
			this.panelMain = new System.Windows.Forms.Panel();
			this.panelRight = new System.Windows.Forms.Panel();
			this.panelRightBottom = new System.Windows.Forms.Panel();
			this.buttonStndsDelH = new DevComponents.DotNetBar.ButtonX();
			this.buttonStndsGraphH = new DevComponents.DotNetBar.ButtonX();
			this.buttonStndsEditH = new DevComponents.DotNetBar.ButtonX();
			this.buttonStndsNewH = new DevComponents.DotNetBar.ButtonX();
			this.labelHField = new System.Windows.Forms.Label();
			this.dataGridViewHField = new System.Windows.Forms.DataGridView();
			this.ColumnHFreq = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnHValue = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnHSteep = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.panelRightTop = new System.Windows.Forms.Panel();
			this.buttonStndsDelE = new DevComponents.DotNetBar.ButtonX();
			this.buttonStndsGraphE = new DevComponents.DotNetBar.ButtonX();
			this.buttonStndsEditE = new DevComponents.DotNetBar.ButtonX();
			this.buttonStndsNewE = new DevComponents.DotNetBar.ButtonX();
			this.labelEField = new System.Windows.Forms.Label();
			this.dataGridViewEField = new System.Windows.Forms.DataGridView();
			this.ColumnEFreq = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnEValue = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnESteep = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.panelLeft = new System.Windows.Forms.Panel();
			this.panelLeftBottom = new System.Windows.Forms.Panel();
			this.labelStandards = new System.Windows.Forms.Label();
			this.dataGridViewStandards = new System.Windows.Forms.DataGridView();
			this.ColumnStandards01 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.buttonDeleteStnd = new DevComponents.DotNetBar.ButtonX();
			this.buttonEditStnd = new DevComponents.DotNetBar.ButtonX();
			this.buttonAddStnd = new DevComponents.DotNetBar.ButtonX();
			this.panelLeftTop = new System.Windows.Forms.Panel();
			this.buttonCopyUserStndDevice = new DevComponents.DotNetBar.ButtonX();
			this.labelUserStndDeviceValue = new System.Windows.Forms.Label();
			this.labelUserStndDevice = new System.Windows.Forms.Label();
			this.panelWhiteBG.SuspendLayout();
			this.panelMain.SuspendLayout();
			this.panelRight.SuspendLayout();
			this.panelRightBottom.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewHField)).BeginInit();
			this.panelRightTop.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewEField)).BeginInit();
			this.panelLeft.SuspendLayout();
			this.panelLeftBottom.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewStandards)).BeginInit();
			this.panelLeftTop.SuspendLayout();
			this.SuspendLayout();
			// 
			// panelWhiteBG
			// 
			this.panelWhiteBG.Controls.Add(this.panelMain);
			this.panelWhiteBG.Controls.SetChildIndex(this.panelMain, 0);
			// 
			// panelMain
			// 
			this.panelMain.Controls.Add(this.panelRight);
			this.panelMain.Controls.Add(this.panelLeft);
			this.panelMain.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelMain.Location = new System.Drawing.Point(0, 23);
			this.panelMain.Name = "panelMain";
			this.panelMain.Size = new System.Drawing.Size(770, 457);
			this.panelMain.TabIndex = 1;
			this.panelMain.SizeChanged += new System.EventHandler(this.panelMain_SizeChanged);
			// 
			// panelRight
			// 
			this.panelRight.Controls.Add(this.panelRightBottom);
			this.panelRight.Controls.Add(this.panelRightTop);
			this.panelRight.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelRight.Location = new System.Drawing.Point(320, 0);
			this.panelRight.Name = "panelRight";
			this.panelRight.Size = new System.Drawing.Size(450, 457);
			this.panelRight.TabIndex = 6;
			// 
			// panelRightBottom
			// 
			this.panelRightBottom.Controls.Add(this.buttonStndsDelH);
			this.panelRightBottom.Controls.Add(this.buttonStndsGraphH);
			this.panelRightBottom.Controls.Add(this.buttonStndsEditH);
			this.panelRightBottom.Controls.Add(this.buttonStndsNewH);
			this.panelRightBottom.Controls.Add(this.labelHField);
			this.panelRightBottom.Controls.Add(this.dataGridViewHField);
			this.panelRightBottom.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelRightBottom.Location = new System.Drawing.Point(0, 225);
			this.panelRightBottom.Name = "panelRightBottom";
			this.panelRightBottom.Size = new System.Drawing.Size(450, 232);
			this.panelRightBottom.TabIndex = 2;
			// 
			// buttonStndsDelH
			// 
			this.buttonStndsDelH.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonStndsDelH.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.buttonStndsDelH.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonStndsDelH.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb;
			this.buttonStndsDelH.Enabled = false;
			this.buttonStndsDelH.Location = new System.Drawing.Point(168, 194);
			this.buttonStndsDelH.Name = "buttonStndsDelH";
			this.buttonStndsDelH.Size = new System.Drawing.Size(75, 23);
			this.buttonStndsDelH.TabIndex = 8;
			this.buttonStndsDelH.Text = "buttonStndsDelH";
			this.buttonStndsDelH.Click += new System.EventHandler(this.buttonStndsDelSeg_Click);
			// 
			// buttonStndsGraphH
			// 
			this.buttonStndsGraphH.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonStndsGraphH.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonStndsGraphH.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonStndsGraphH.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb;
			this.buttonStndsGraphH.Enabled = false;
			this.buttonStndsGraphH.Location = new System.Drawing.Point(327, 194);
			this.buttonStndsGraphH.Name = "buttonStndsGraphH";
			this.buttonStndsGraphH.Size = new System.Drawing.Size(107, 23);
			this.buttonStndsGraphH.TabIndex = 7;
			this.buttonStndsGraphH.Text = "buttonStndsGraphH";
			this.buttonStndsGraphH.Click += new System.EventHandler(this.buttonStndsGraph_Click);
			// 
			// buttonStndsEditH
			// 
			this.buttonStndsEditH.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonStndsEditH.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.buttonStndsEditH.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonStndsEditH.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb;
			this.buttonStndsEditH.Enabled = false;
			this.buttonStndsEditH.Location = new System.Drawing.Point(87, 194);
			this.buttonStndsEditH.Name = "buttonStndsEditH";
			this.buttonStndsEditH.Size = new System.Drawing.Size(75, 23);
			this.buttonStndsEditH.TabIndex = 5;
			this.buttonStndsEditH.Text = "buttonStndsEditH";
			this.buttonStndsEditH.Click += new System.EventHandler(this.buttonStndsEditH_Click);
			// 
			// buttonStndsNewH
			// 
			this.buttonStndsNewH.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonStndsNewH.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.buttonStndsNewH.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonStndsNewH.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb;
			this.buttonStndsNewH.Enabled = false;
			this.buttonStndsNewH.Location = new System.Drawing.Point(6, 194);
			this.buttonStndsNewH.Name = "buttonStndsNewH";
			this.buttonStndsNewH.Size = new System.Drawing.Size(75, 23);
			this.buttonStndsNewH.TabIndex = 4;
			this.buttonStndsNewH.Text = "buttonStndsNewH";
			this.buttonStndsNewH.Click += new System.EventHandler(this.buttonStndsNewSeg_Click);
			// 
			// labelHField
			// 
			this.labelHField.AutoSize = true;
			this.labelHField.Location = new System.Drawing.Point(3, 3);
			this.labelHField.Name = "labelHField";
			this.labelHField.Size = new System.Drawing.Size(59, 13);
			this.labelHField.TabIndex = 3;
			this.labelHField.Text = "labelHField";
			// 
			// dataGridViewHField
			// 
			this.dataGridViewHField.AllowUserToAddRows = false;
			this.dataGridViewHField.AllowUserToDeleteRows = false;
			this.dataGridViewHField.AllowUserToResizeColumns = false;
			this.dataGridViewHField.AllowUserToResizeRows = false;
			this.dataGridViewHField.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.dataGridViewHField.BackgroundColor = System.Drawing.Color.White;
			dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle1.BackColor = System.Drawing.Color.LightGray;
			dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.LightGray;
			dataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
			this.dataGridViewHField.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
			this.dataGridViewHField.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dataGridViewHField.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ColumnHFreq,
            this.ColumnHValue,
            this.ColumnHSteep});
			dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.LightGray;
			dataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dataGridViewHField.DefaultCellStyle = dataGridViewCellStyle2;
			this.dataGridViewHField.EnableHeadersVisualStyles = false;
			this.dataGridViewHField.GridColor = System.Drawing.Color.DarkGray;
			this.dataGridViewHField.Location = new System.Drawing.Point(6, 19);
			this.dataGridViewHField.Name = "dataGridViewHField";
			this.dataGridViewHField.ReadOnly = true;
			this.dataGridViewHField.RowHeadersVisible = false;
			this.dataGridViewHField.RowTemplate.Height = 18;
			this.dataGridViewHField.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this.dataGridViewHField.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.dataGridViewHField.ShowCellToolTips = false;
			this.dataGridViewHField.Size = new System.Drawing.Size(428, 169);
			this.dataGridViewHField.TabIndex = 2;
			this.dataGridViewHField.SizeChanged += new System.EventHandler(this.dataGridViewFields_SizeChanged);
			this.dataGridViewHField.CellMouseDoubleClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dataGridViewFields_CellMouseDoubleClick);
			this.dataGridViewHField.SelectionChanged += new System.EventHandler(this.dataGridViewHField_SelectionChanged);
			this.dataGridViewHField.KeyDown += new System.Windows.Forms.KeyEventHandler(this.dataGridViewHField_KeyDown);
			// 
			// ColumnHFreq
			// 
			this.ColumnHFreq.HeaderText = "ColumnHFreq";
			this.ColumnHFreq.Name = "ColumnHFreq";
			this.ColumnHFreq.ReadOnly = true;
			this.ColumnHFreq.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// ColumnHValue
			// 
			this.ColumnHValue.HeaderText = "ColumnHValue";
			this.ColumnHValue.Name = "ColumnHValue";
			this.ColumnHValue.ReadOnly = true;
			this.ColumnHValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// ColumnHSteep
			// 
			this.ColumnHSteep.HeaderText = "ColumnHSteep";
			this.ColumnHSteep.Name = "ColumnHSteep";
			this.ColumnHSteep.ReadOnly = true;
			this.ColumnHSteep.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// panelRightTop
			// 
			this.panelRightTop.Controls.Add(this.buttonStndsDelE);
			this.panelRightTop.Controls.Add(this.buttonStndsGraphE);
			this.panelRightTop.Controls.Add(this.buttonStndsEditE);
			this.panelRightTop.Controls.Add(this.buttonStndsNewE);
			this.panelRightTop.Controls.Add(this.labelEField);
			this.panelRightTop.Controls.Add(this.dataGridViewEField);
			this.panelRightTop.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelRightTop.ForeColor = System.Drawing.Color.Black;
			this.panelRightTop.Location = new System.Drawing.Point(0, 0);
			this.panelRightTop.Name = "panelRightTop";
			this.panelRightTop.Size = new System.Drawing.Size(450, 225);
			this.panelRightTop.TabIndex = 1;
			// 
			// buttonStndsDelE
			// 
			this.buttonStndsDelE.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonStndsDelE.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.buttonStndsDelE.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonStndsDelE.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb;
			this.buttonStndsDelE.Enabled = false;
			this.buttonStndsDelE.Location = new System.Drawing.Point(168, 196);
			this.buttonStndsDelE.Name = "buttonStndsDelE";
			this.buttonStndsDelE.Size = new System.Drawing.Size(75, 23);
			this.buttonStndsDelE.TabIndex = 6;
			this.buttonStndsDelE.Text = "buttonStndsDelE";
			this.buttonStndsDelE.Click += new System.EventHandler(this.buttonStndsDelSeg_Click);
			// 
			// buttonStndsGraphE
			// 
			this.buttonStndsGraphE.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonStndsGraphE.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonStndsGraphE.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonStndsGraphE.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb;
			this.buttonStndsGraphE.Enabled = false;
			this.buttonStndsGraphE.Location = new System.Drawing.Point(327, 196);
			this.buttonStndsGraphE.Name = "buttonStndsGraphE";
			this.buttonStndsGraphE.Size = new System.Drawing.Size(107, 23);
			this.buttonStndsGraphE.TabIndex = 7;
			this.buttonStndsGraphE.Text = "buttonStndsGraphE";
			this.buttonStndsGraphE.Click += new System.EventHandler(this.buttonStndsGraph_Click);
			// 
			// buttonStndsEditE
			// 
			this.buttonStndsEditE.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonStndsEditE.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.buttonStndsEditE.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonStndsEditE.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb;
			this.buttonStndsEditE.Enabled = false;
			this.buttonStndsEditE.Location = new System.Drawing.Point(87, 196);
			this.buttonStndsEditE.Name = "buttonStndsEditE";
			this.buttonStndsEditE.Size = new System.Drawing.Size(75, 23);
			this.buttonStndsEditE.TabIndex = 5;
			this.buttonStndsEditE.Text = "buttonStndsEditE";
			this.buttonStndsEditE.Click += new System.EventHandler(this.buttonStndsEditE_Click);
			// 
			// buttonStndsNewE
			// 
			this.buttonStndsNewE.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonStndsNewE.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.buttonStndsNewE.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonStndsNewE.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb;
			this.buttonStndsNewE.Enabled = false;
			this.buttonStndsNewE.Location = new System.Drawing.Point(6, 196);
			this.buttonStndsNewE.Name = "buttonStndsNewE";
			this.buttonStndsNewE.Size = new System.Drawing.Size(75, 23);
			this.buttonStndsNewE.TabIndex = 4;
			this.buttonStndsNewE.Text = "buttonStndsNewE";
			this.buttonStndsNewE.Click += new System.EventHandler(this.buttonStndsNewSeg_Click);
			// 
			// labelEField
			// 
			this.labelEField.AutoSize = true;
			this.labelEField.Location = new System.Drawing.Point(3, 10);
			this.labelEField.Name = "labelEField";
			this.labelEField.Size = new System.Drawing.Size(58, 13);
			this.labelEField.TabIndex = 3;
			this.labelEField.Text = "labelEField";
			// 
			// dataGridViewEField
			// 
			this.dataGridViewEField.AllowUserToAddRows = false;
			this.dataGridViewEField.AllowUserToDeleteRows = false;
			this.dataGridViewEField.AllowUserToResizeColumns = false;
			this.dataGridViewEField.AllowUserToResizeRows = false;
			this.dataGridViewEField.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.dataGridViewEField.BackgroundColor = System.Drawing.Color.White;
			dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle3.BackColor = System.Drawing.Color.LightGray;
			dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.LightGray;
			dataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
			this.dataGridViewEField.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle3;
			this.dataGridViewEField.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dataGridViewEField.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ColumnEFreq,
            this.ColumnEValue,
            this.ColumnESteep});
			dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.LightGray;
			dataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dataGridViewEField.DefaultCellStyle = dataGridViewCellStyle4;
			this.dataGridViewEField.EnableHeadersVisualStyles = false;
			this.dataGridViewEField.GridColor = System.Drawing.Color.DarkGray;
			this.dataGridViewEField.Location = new System.Drawing.Point(6, 26);
			this.dataGridViewEField.Name = "dataGridViewEField";
			this.dataGridViewEField.ReadOnly = true;
			this.dataGridViewEField.RowHeadersVisible = false;
			this.dataGridViewEField.RowTemplate.Height = 18;
			this.dataGridViewEField.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this.dataGridViewEField.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.dataGridViewEField.ShowCellToolTips = false;
			this.dataGridViewEField.Size = new System.Drawing.Size(428, 164);
			this.dataGridViewEField.TabIndex = 2;
			this.dataGridViewEField.SizeChanged += new System.EventHandler(this.dataGridViewFields_SizeChanged);
			this.dataGridViewEField.CellMouseDoubleClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dataGridViewFields_CellMouseDoubleClick);
			this.dataGridViewEField.SelectionChanged += new System.EventHandler(this.dataGridViewEField_SelectionChanged);
			this.dataGridViewEField.KeyDown += new System.Windows.Forms.KeyEventHandler(this.dataGridViewEField_KeyDown);
			// 
			// ColumnEFreq
			// 
			this.ColumnEFreq.HeaderText = "ColumnEFreq";
			this.ColumnEFreq.Name = "ColumnEFreq";
			this.ColumnEFreq.ReadOnly = true;
			this.ColumnEFreq.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// ColumnEValue
			// 
			this.ColumnEValue.HeaderText = "ColumnEValue";
			this.ColumnEValue.Name = "ColumnEValue";
			this.ColumnEValue.ReadOnly = true;
			this.ColumnEValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// ColumnESteep
			// 
			this.ColumnESteep.HeaderText = "ColumnESteep";
			this.ColumnESteep.Name = "ColumnESteep";
			this.ColumnESteep.ReadOnly = true;
			this.ColumnESteep.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// panelLeft
			// 
			this.panelLeft.Controls.Add(this.panelLeftBottom);
			this.panelLeft.Controls.Add(this.panelLeftTop);
			this.panelLeft.Dock = System.Windows.Forms.DockStyle.Left;
			this.panelLeft.Location = new System.Drawing.Point(0, 0);
			this.panelLeft.Name = "panelLeft";
			this.panelLeft.Size = new System.Drawing.Size(320, 457);
			this.panelLeft.TabIndex = 5;
			// 
			// panelLeftBottom
			// 
			this.panelLeftBottom.Controls.Add(this.labelStandards);
			this.panelLeftBottom.Controls.Add(this.dataGridViewStandards);
			this.panelLeftBottom.Controls.Add(this.buttonDeleteStnd);
			this.panelLeftBottom.Controls.Add(this.buttonEditStnd);
			this.panelLeftBottom.Controls.Add(this.buttonAddStnd);
			this.panelLeftBottom.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelLeftBottom.Location = new System.Drawing.Point(0, 72);
			this.panelLeftBottom.Name = "panelLeftBottom";
			this.panelLeftBottom.Size = new System.Drawing.Size(320, 385);
			this.panelLeftBottom.TabIndex = 7;
			// 
			// labelStandards
			// 
			this.labelStandards.AutoSize = true;
			this.labelStandards.Location = new System.Drawing.Point(0, 10);
			this.labelStandards.Name = "labelStandards";
			this.labelStandards.Padding = new System.Windows.Forms.Padding(10, 0, 0, 0);
			this.labelStandards.Size = new System.Drawing.Size(87, 13);
			this.labelStandards.TabIndex = 3;
			this.labelStandards.Text = "labelStandards";
			// 
			// dataGridViewStandards
			// 
			this.dataGridViewStandards.AllowUserToAddRows = false;
			this.dataGridViewStandards.AllowUserToDeleteRows = false;
			this.dataGridViewStandards.AllowUserToResizeColumns = false;
			this.dataGridViewStandards.AllowUserToResizeRows = false;
			this.dataGridViewStandards.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left)));
			this.dataGridViewStandards.BackgroundColor = System.Drawing.Color.White;
			// a header row of a few pixels instead of none: without one Mono's grid leaves this list's first row blank
			this.dataGridViewStandards.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
			this.dataGridViewStandards.ColumnHeadersHeight = 4;
			this.dataGridViewStandards.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ColumnStandards01});
			dataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle5.ForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle5.SelectionBackColor = System.Drawing.Color.LightGray;
			dataGridViewCellStyle5.SelectionForeColor = System.Drawing.Color.Black;
			dataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dataGridViewStandards.DefaultCellStyle = dataGridViewCellStyle5;
			this.dataGridViewStandards.GridColor = System.Drawing.Color.DarkGray;
			this.dataGridViewStandards.Location = new System.Drawing.Point(13, 26);
			this.dataGridViewStandards.Name = "dataGridViewStandards";
			this.dataGridViewStandards.ReadOnly = true;
			this.dataGridViewStandards.RowHeadersVisible = false;
			this.dataGridViewStandards.RowTemplate.Height = 18;
			this.dataGridViewStandards.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this.dataGridViewStandards.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.dataGridViewStandards.ShowCellToolTips = false;
			this.dataGridViewStandards.Size = new System.Drawing.Size(284, 315);
			this.dataGridViewStandards.TabIndex = 1;
			this.dataGridViewStandards.KeyDown += new System.Windows.Forms.KeyEventHandler(this.dataGridViewStandards_KeyDown);
			this.dataGridViewStandards.SelectionChanged += new System.EventHandler(this.dataGridViewStandards_SelectionChanged);
			this.dataGridViewStandards.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.dataGridViewStandards_KeyPress);
			// 
			// ColumnStandards01
			// 
			this.ColumnStandards01.HeaderText = "Column01";
			this.ColumnStandards01.Name = "ColumnStandards01";
			this.ColumnStandards01.ReadOnly = true;
			this.ColumnStandards01.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			// 
			// buttonDeleteStnd
			// 
			this.buttonDeleteStnd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonDeleteStnd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.buttonDeleteStnd.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonDeleteStnd.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb;
			this.buttonDeleteStnd.Enabled = false;
			this.buttonDeleteStnd.Location = new System.Drawing.Point(175, 347);
			this.buttonDeleteStnd.Name = "buttonDeleteStnd";
			this.buttonDeleteStnd.Size = new System.Drawing.Size(75, 23);
			this.buttonDeleteStnd.TabIndex = 5;
			this.buttonDeleteStnd.Text = "buttonDeleteStnd";
			this.buttonDeleteStnd.Click += new System.EventHandler(this.buttonDeleteStnd_Click);
			// 
			// buttonEditStnd
			// 
			this.buttonEditStnd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonEditStnd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.buttonEditStnd.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonEditStnd.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb;
			this.buttonEditStnd.Enabled = false;
			this.buttonEditStnd.Location = new System.Drawing.Point(94, 347);
			this.buttonEditStnd.Name = "buttonEditStnd";
			this.buttonEditStnd.Size = new System.Drawing.Size(75, 23);
			this.buttonEditStnd.TabIndex = 4;
			this.buttonEditStnd.Text = "buttonEditStnd";
			this.buttonEditStnd.Click += new System.EventHandler(this.buttonEditStnd_Click);
			// 
			// buttonAddStnd
			// 
			this.buttonAddStnd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonAddStnd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.buttonAddStnd.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonAddStnd.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb;
			this.buttonAddStnd.Enabled = false;
			this.buttonAddStnd.Location = new System.Drawing.Point(13, 347);
			this.buttonAddStnd.Name = "buttonAddStnd";
			this.buttonAddStnd.Size = new System.Drawing.Size(75, 23);
			this.buttonAddStnd.TabIndex = 2;
			this.buttonAddStnd.Text = "buttonAddStnd";
			this.buttonAddStnd.Click += new System.EventHandler(this.buttonAddStnd_Click);
			// 
			// panelLeftTop
			// 
			this.panelLeftTop.Controls.Add(this.buttonCopyUserStndDevice);
			this.panelLeftTop.Controls.Add(this.labelUserStndDeviceValue);
			this.panelLeftTop.Controls.Add(this.labelUserStndDevice);
			this.panelLeftTop.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelLeftTop.Location = new System.Drawing.Point(0, 0);
			this.panelLeftTop.Name = "panelLeftTop";
			this.panelLeftTop.Size = new System.Drawing.Size(320, 72);
			this.panelLeftTop.TabIndex = 6;
			// 
			// buttonCopyUserStndDevice
			// 
			this.buttonCopyUserStndDevice.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton;
			this.buttonCopyUserStndDevice.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonCopyUserStndDevice.ColorScheme.DockSiteBackColorGradientAngle = 0;
			this.buttonCopyUserStndDevice.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb;
			this.buttonCopyUserStndDevice.Image = global::Jalvanor.Properties.Resources.CopyUserStnd;
			this.buttonCopyUserStndDevice.Location = new System.Drawing.Point(280, 47);
			this.buttonCopyUserStndDevice.Name = "buttonCopyUserStndDevice";
			this.buttonCopyUserStndDevice.Size = new System.Drawing.Size(21, 21);
			this.buttonCopyUserStndDevice.TabIndex = 2;
			this.buttonCopyUserStndDevice.Click += new System.EventHandler(this.buttonCopyUserStndDevice_Click);
			// 
			// labelUserStndDeviceValue
			// 
			this.labelUserStndDeviceValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.labelUserStndDeviceValue.Location = new System.Drawing.Point(13, 26);
			this.labelUserStndDeviceValue.Name = "labelUserStndDeviceValue";
			this.labelUserStndDeviceValue.Size = new System.Drawing.Size(288, 18);
			this.labelUserStndDeviceValue.TabIndex = 1;
			this.labelUserStndDeviceValue.Text = "labelUserStndDeviceValue";
			this.labelUserStndDeviceValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.labelUserStndDeviceValue.Click += new System.EventHandler(this.labelUserStndDeviceValue_Click);
			// 
			// labelUserStndDevice
			// 
			this.labelUserStndDevice.AutoSize = true;
			this.labelUserStndDevice.Location = new System.Drawing.Point(0, 10);
			this.labelUserStndDevice.Name = "labelUserStndDevice";
			this.labelUserStndDevice.Padding = new System.Windows.Forms.Padding(10, 0, 0, 0);
			this.labelUserStndDevice.Size = new System.Drawing.Size(117, 13);
			this.labelUserStndDevice.TabIndex = 0;
			this.labelUserStndDevice.Text = "labelUserStndDevice";
			// 
			// TaskViewStandardsBase
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.Name = "TaskViewStandardsBase";
			this.panelWhiteBG.ResumeLayout(false);
			this.panelWhiteBG.PerformLayout();
			this.panelMain.ResumeLayout(false);
			this.panelRight.ResumeLayout(false);
			this.panelRightBottom.ResumeLayout(false);
			this.panelRightBottom.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewHField)).EndInit();
			this.panelRightTop.ResumeLayout(false);
			this.panelRightTop.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewEField)).EndInit();
			this.panelLeft.ResumeLayout(false);
			this.panelLeftBottom.ResumeLayout(false);
			this.panelLeftBottom.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewStandards)).EndInit();
			this.panelLeftTop.ResumeLayout(false);
			this.panelLeftTop.PerformLayout();
			this.ResumeLayout(false);

		}

		#endregion
	}
}
