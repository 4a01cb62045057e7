/*
 * The constructor runs in a fixed order: settings from the user's folder, then the language texts,
 * then controls, dock windows and their texts, then standards, sites and the remembered database,
 * and finally the task view containers and event subscriptions. OnLoad creates every container's
 * controls, selects the start container, passes the start arguments to the task views and starts
 * the 10 ms poll timer. Each tick lets the communication manager dispatch queued work, which
 * drives the connection handlers below. Closing waits for the disconnect, saves the settings and
 * closes the database.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using DevComponents.DotNetBar;
using Jalvanor.DatasetArchive.NBM;
using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;
using Jalvanor.Standard.NBM;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// The application's main window: hosts the task view containers (main menu, tool bar, dock
	/// windows, status line), polls the communication manager's queues, runs the initial commands
	/// after a device has connected and loads/saves the settings.
	/// </summary>
	public class MainForm : Office2007FormCustom
	{
		#region Members

		/// <summary>
		/// Closed and released in OnLoad once the window is ready.
		/// </summary>
		private SplashScreen m_SplashScreen;
		private string[] m_astrStartArgs;
		private string m_strSettingsPath;
		private List<TaskViewContainerBase> m_lContainers = new List<TaskViewContainerBase>();
		private TaskViewContainerBase m_ActiveContainer;
		/// <summary>
		/// Parallel arrays with one entry per dock window: 0 is the index, 1 the view options and 2
		/// the measurement parameters. SelectContainer, SaveSettings and the settings methods rely
		/// on this order.
		/// </summary>
		private CDockWindowSettings[] m_aDockWindowSettings;
		private Panel[] m_aDockWindows;
		private Panel[] m_aDockWindowContents;
		private Splitter[] m_aDockWindowSplitters;
		/// <summary>
		/// Holds the device date between HandleGetDate and HandleGetTime, which combines it with
		/// the device time.
		/// </summary>
		private DateTime m_DeviceDate;

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.MenuStrip menuStripMain;
		private System.Windows.Forms.ToolStripMenuItem buttonItemFile;
		private System.Windows.Forms.ToolStripMenuItem buttonItemFileNew;
		private System.Windows.Forms.ToolStripMenuItem buttonItemFileOpen;
		private System.Windows.Forms.ToolStripMenuItem buttonItemFileZipExport;
		private System.Windows.Forms.ToolStripMenuItem buttonItemFileZipImport;
		private System.Windows.Forms.ToolStripMenuItem buttonItemFilePrinterSettings;
		private System.Windows.Forms.ToolStripMenuItem buttonItemRestore;
		private System.Windows.Forms.ToolStripMenuItem buttonItemFileExit;
		private DevComponents.DotNetBar.Bar barToolBar;
		private System.Windows.Forms.Panel panelContainers;
		private System.Windows.Forms.StatusStrip statusStrip;
		private System.Windows.Forms.ToolStripStatusLabel labelStatusLine;
		private System.Windows.Forms.ToolStripProgressBar progressBarStatusLine;
		private System.Windows.Forms.Timer timerPollQueues;
		private System.Windows.Forms.SaveFileDialog saveFileDialogDatabase;
		private System.Windows.Forms.OpenFileDialog openFileDialogDatabase;

		#endregion

		#region Construction

		/// <summary>
		/// The order matters: the message boxes get this form as their owner first, settings come
		/// before the dictionary because they name the language, the dictionary comes before any
		/// control text, and dock windows exist before their caption texts are set.
		/// </summary>
		public MainForm( SplashScreen Splash, string[] args, Version AppVersion, string AppVersionExt )
		{
			m_SplashScreen = Splash;
			m_astrStartArgs = args;

			OKBox.MainForm = this;
			ThreeButtonBox.MainForm = this;
			YesNoBox.MainForm = this;
			CSharedObjects.AppVersion = AppVersion;
			CSharedObjects.AppVersionExt = AppVersionExt;

			LoadSettings( );

			// texts: the language the settings name (a change applies after restart); besides the
			// fallback each <language>.lng beside the exe is one, lines of key TAB text (UTF-8)
			CDictionary.CreateDefaultDictionary( );
			// The chosen language's texts go into the variable dictionary. A language setting with
			// no matching file reverts to the fallback language, which needs no file.
			CDictionary.VariableDictionary = new Dictionary<string, string>( );
			List<string> lLanguages = new List<string>( ) { CSharedObjects.FallBackLanguage };
			foreach ( string strFile in Directory.GetFiles( AppDomain.CurrentDomain.BaseDirectory, "*.lng" ) )
				lLanguages.Add( Path.GetFileNameWithoutExtension( strFile ) );
			CSharedObjects.AvailableLanguages = lLanguages.ToArray( );
			if ( Array.IndexOf( CSharedObjects.AvailableLanguages, CApplicationSettings.Language ) < 0 )
				CApplicationSettings.Language = CSharedObjects.FallBackLanguage;
			else if ( CApplicationSettings.Language != CSharedObjects.FallBackLanguage )
			{
				foreach ( string strLine in File.ReadAllLines( Path.Combine( AppDomain.CurrentDomain.BaseDirectory, CApplicationSettings.Language + ".lng" ), System.Text.Encoding.UTF8 ) )
				{
					// Split into at most two parts so tabs inside the text survive:
					// Key<TAB>Text<TAB>more gives key "Key" and text "Text<TAB>more". Lines
					// without a tab are skipped, and a later line with the same key wins.
					string[] astrEntry = strLine.Split( new char[] { '\t' }, 2 );
					if ( astrEntry.Length == 2 )
						CDictionary.VariableDictionary[astrEntry[0]] = astrEntry[1];
				}
			}

			InitializeComponent( );
			InitializeDockWindows( );
			AssignMultilingualTexts( );
			ApplyWindowSettings( );

			LoadStandards( );
			Jalvanor.Site.CSiteAutoFill.LoadSites( CApplicationSettings.GPSSitesPath );
			OpenDatabaseAtStart( );

			CreateContainers( );
			RegisterToEvents( );
		}

		#endregion

		#region Settings

		/// <summary>
		/// loads the settings from the user's folder; paths not set yet point into that folder
		/// </summary>
		private void LoadSettings( )
		{
			// A folder under the user's documents, created on first start; it holds the settings
			// file and is the default for every data directory.
			string strUserPath = Environment.GetFolderPath( Environment.SpecialFolder.Personal ) + @"\JalvanorSafety\NBM-TS";
			if ( !Directory.Exists( strUserPath ) )
				Directory.CreateDirectory( strUserPath );
			m_strSettingsPath = strUserPath + @"\Settings.xml";

			CApplicationSettings.DockWindowIndex = new CDockWindowSettings( );
			CApplicationSettings.DockWindowViewOptions = new CDockWindowSettings( );
			CApplicationSettings.DockWindowMeasParams = new CDockWindowSettings( );
			// Lists the three dock settings in dock window order for the loops that copy them to
			// and from the panels; SetDefaultDockWindowSettings fills them before the settings
			// file is read.
			m_aDockWindowSettings = new CDockWindowSettings[] { CApplicationSettings.DockWindowIndex, CApplicationSettings.DockWindowViewOptions, CApplicationSettings.DockWindowMeasParams };
			SetDefaultDockWindowSettings( );

			CApplicationSettings.LoadSettings( m_strSettingsPath );

			// Directories the settings leave null fall back to the user folder, and the sites file
			// falls back to SiteData.tab in that folder; an empty decimal separator takes the
			// current culture's separator.
			if ( CApplicationSettings.DirectoryDatabase == null )
				CApplicationSettings.DirectoryDatabase = strUserPath;
			if ( CApplicationSettings.DirectoryExport == null )
				CApplicationSettings.DirectoryExport = strUserPath;
			if ( CApplicationSettings.DirectoryDeviceSetups == null )
				CApplicationSettings.DirectoryDeviceSetups = strUserPath;
			if ( CApplicationSettings.DirectoryStandards == null )
				CApplicationSettings.DirectoryStandards = strUserPath;
			if ( CApplicationSettings.GPSSitesPath == null )
				CApplicationSettings.GPSSitesPath = strUserPath + @"\SiteData.tab";
			if ( CApplicationSettings.ExportDecimalSeparator == string.Empty )
				CApplicationSettings.ExportDecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator;
		}

		private void SaveSettings( )
		{
			CApplicationSettings.IsFirstProgramStart = false;
			CApplicationSettings.WindowState = ( this.WindowState == FormWindowState.Maximized ) ? "Maximized" : "Normal";
			// When the window is maximized or minimized, RestoreBounds is saved, so the next start
			// gets the normal size and position back; a minimized window is saved with state
			// Normal.
			Rectangle WindowBounds = ( this.WindowState == FormWindowState.Normal ) ? this.Bounds : this.RestoreBounds;
			CApplicationSettings.WindowLocationX = WindowBounds.X;
			CApplicationSettings.WindowLocationY = WindowBounds.Y;
			CApplicationSettings.WindowWidth = WindowBounds.Width;
			CApplicationSettings.WindowHeight = WindowBounds.Height;
			// Dock side and width are read back from the panels, so changes made with the
			// splitters are kept.
			for ( int i = 0; i < m_aDockWindows.Length; i++ )
			{
				m_aDockWindowSettings[i].DockSide = ( int )m_aDockWindows[i].Dock;
				m_aDockWindowSettings[i].DockWidth = m_aDockWindows[i].Width;
			}
			CApplicationSettings.SaveSettings( m_strSettingsPath );
		}

		private void ApplyWindowSettings( )
		{
			// Saved bounds apply only when both sizes are positive. StartPosition must become
			// Manual, or the form's centring would override the location. Maximized is set after
			// the bounds, so restoring the window returns to them.
			if ( CApplicationSettings.WindowWidth > 0 && CApplicationSettings.WindowHeight > 0 )
			{
				this.StartPosition = FormStartPosition.Manual;
				this.Bounds = new Rectangle( CApplicationSettings.WindowLocationX, CApplicationSettings.WindowLocationY,
					CApplicationSettings.WindowWidth, CApplicationSettings.WindowHeight );
			}
			if ( CApplicationSettings.WindowState == "Maximized" )
				this.WindowState = FormWindowState.Maximized;
		}

		private void SetDefaultDockWindowSettings( )
		{
			// Defaults per dock window: index on the left, 260 wide; view options on the right,
			// 220; measurement parameters on the right, 260. This array needs as many entries as
			// m_aDockWindowSettings.
			int[] anWidths = { 260, 220, 260 };
			for ( int i = 0; i < m_aDockWindowSettings.Length; i++ )
			{
				m_aDockWindowSettings[i].DockSide = ( int )( ( i == 0 ) ? DockStyle.Left : DockStyle.Right );
				m_aDockWindowSettings[i].DockWidth = anWidths[i];
			}
		}

		#endregion

		#region Standards, database

		/// <summary>
		/// safety standards from the file beside the program, user standards (USER*.nbs) from the standards directory
		/// </summary>
		private void LoadStandards( )
		{
			// A missing or unreadable safety standards file is only traced, leaving
			// SafetyStandards and its MD5 as they were; user standards are loaded either way.
			try
			{
				byte[] md5;
				CSharedObjects.SafetyStandards = CStandardSet.LoadSafetyStandards( CSharedObjects.SafetyStandardsPath, out md5 );
				CSharedObjects.SafetyStandardsMD5 = md5;
			}
			catch ( Exception ex )
			{
				Trace.WriteLine( "MainForm: no safety standards\t" + ex.GetType( ).ToString( ) );
				Trace.Flush( );
			}
			CSharedObjects.UserStandards = CStandardSet.LoadUserStandards( CApplicationSettings.DirectoryStandards );
		}

		private void OpenDatabaseAtStart( )
		{
			// If no database is remembered, or its file no longer exists, none is opened; OnLoad
			// then asks for one.
			if ( !File.Exists( CApplicationSettings.OpenedDatasetArchivePath ) )
				return;
			try
			{
				CSharedObjects.DatasetArchive.OpenArchive( CApplicationSettings.OpenedDatasetArchivePath );
			}
			catch ( Exception ex )
			{
				Trace.WriteLine( "MainForm: database not opened\t" + ex.GetType( ).ToString( ) );
				Trace.Flush( );
			}
		}

		/// <summary>
		/// creates (New) or opens a database and keeps its path in the settings
		/// </summary>
		private void OpenDatabase( string Path, bool New )
		{
			// Refused while the shared archive reports being in use; nothing changes in that case.
			if ( CSharedObjects.DatasetArchiveInUse )
			{
				OKBox.ShowDialog( CDictionary.GetDictionaryEntry( "DSArchiveInUseText" ), CDictionary.GetDictionaryEntry( "MainFormTitle" ), OKBox.teIcon.EXCLAMATION );
				return;
			}
			// The old path and open state are kept so a failed create or open can restore both.
			string strOldPath = CApplicationSettings.OpenedDatasetArchivePath;
			bool fWasOpened = CSharedObjects.DatasetArchive.IsOpened;
			// Set before the attempt and reset to the old path in each catch, so the settings only
			// keep a path that actually opened.
			CApplicationSettings.OpenedDatasetArchivePath = Path;
			try
			{
				if ( New )
				{
					// A new database replaces any open one, which is closed first.
					if ( CSharedObjects.DatasetArchive.IsOpened )
						CSharedObjects.DatasetArchive.CloseArchive( );
					CSharedObjects.DatasetArchive.CreateArchive( Path );
				}
				else
				{
					CSharedObjects.DatasetArchive.OpenArchive( Path );
				}
			}
			catch ( FileInUseException )
			{
				CApplicationSettings.OpenedDatasetArchivePath = strOldPath;
				OKBox.ShowDialog( CDictionary.GetDictionaryEntry( "DSArchiveInUseText" ), CDictionary.GetDictionaryEntry( "MainFormTitle" ), OKBox.teIcon.ERROR );
			}
			catch ( Exception ex )
			{
				CApplicationSettings.OpenedDatasetArchivePath = strOldPath;
				Trace.WriteLine( "MainForm: database\t" + ex.GetType( ).ToString( ) );
				Trace.Flush( );
				OKBox.ShowDialog( CDictionary.GetDictionaryEntry( "FileNotValidText" ), CDictionary.GetDictionaryEntry( "MainFormTitle" ), OKBox.teIcon.ERROR );
			}
			// the archive closes the open database before it checks the new file: that one is opened again
			if ( fWasOpened && !CSharedObjects.DatasetArchive.IsOpened )
				CSharedObjects.DatasetArchive.OpenArchive( strOldPath );
		}

		#endregion

		#region Containers

		private void CreateContainers( )
		{
			// The containers are sorted by Identifier below, so the menu order follows the
			// identifiers rather than this list. The add-on container exists only when add-ons
			// were loaded from the AddOns folder beside the program.
			m_lContainers.Add( new TaskViewContainerConfiguration( ) );
			m_lContainers.Add( new TaskViewContainerDatalogger( ) );
			m_lContainers.Add( new TaskViewContainerMeas( ) );
			m_lContainers.Add( new TaskViewContainerDatabase( ) );
			m_lContainers.Add( new TaskViewContainerExtras( ) );
			if ( TaskViewContainerAddOns.LoadAddOns( Application.StartupPath + "\\AddOns" ) )
				m_lContainers.Add( new TaskViewContainerAddOns( ) );
			m_lContainers.Sort( delegate( TaskViewContainerBase a, TaskViewContainerBase b ) { return a.Identifier.CompareTo( b.Identifier ); } );

			// Each container is added hidden to fill the shared panel and gets a menu item whose
			// Tag points back to it. menuItemContainer_Click and SelectContainer's check marks use
			// that Tag; the File item has none.
			foreach ( TaskViewContainerBase Container in m_lContainers )
			{
				Container.Dock = DockStyle.Fill;
				Container.Visible = false;
				this.panelContainers.Controls.Add( Container );

				ToolStripMenuItem Item = new ToolStripMenuItem( Container.Caption );
				Item.Tag = Container;
				Item.Click += new EventHandler( this.menuItemContainer_Click );
				this.menuStripMain.Items.Add( Item );
			}
		}

		/// <summary>
		/// the active container becomes inactive (false: it stays), the new one shows its tool bar
		/// groups and dock window contents and becomes active
		/// </summary>
		private bool SelectContainer( TaskViewContainerBase Container )
		{
			// Choosing the container that is already active does nothing and counts as success.
			if ( Container == m_ActiveContainer )
				return true;
			if ( m_ActiveContainer != null )
			{
				// If the active container refuses to go inactive, nothing changes and it stays
				// visible and active.
				if ( !m_ActiveContainer.BecomeInactive( ) )
					return false;
				m_ActiveContainer.Visible = false;
			}

			m_ActiveContainer = Container;
			Container.Visible = true;
			Container.BringToFront( );

			// The tool bar holds only the new container's groups; a null value leaves it empty.
			this.barToolBar.Items.Clear( );
			if ( Container.ToolBarGroups != null )
				this.barToolBar.Items.AddRange( Container.ToolBarGroups );

			// Each dock window shows the container's content for it, or is hidden when that
			// content is null.
			ShowDockWindow( 0, Container.DockWindowIndexContent );
			ShowDockWindow( 1, Container.DockWindowViewOptionsContent );
			ShowDockWindow( 2, Container.DockWindowMeasParamsContent );

			foreach ( ToolStripItem Item in this.menuStripMain.Items )
			{
				if ( Item.Tag != null )
				{
					( ( ToolStripMenuItem )Item ).Checked = ( Item.Tag == Container );
					Item.Font = new Font( this.menuStripMain.Font, ( Item.Tag == Container ) ? FontStyle.Bold : FontStyle.Regular );
				}
			}

			// Called last, once the tool bar, dock windows and menu already show the new
			// container.
			Container.BecomeActive( );
			return true;
		}

		/// <summary>
		/// each start argument goes to the task views until one takes it; its container and view are selected
		/// </summary>
		private void ProcessStartArgs( )
		{
			// For each argument, the containers are asked in sorted order and, within each, its
			// task views. The first task view that returns true takes the argument, and no other
			// sees it. An argument nobody takes is ignored; with several taken arguments, the last
			// one decides which view stays selected.
			if ( m_astrStartArgs == null )
				return;
			foreach ( string strArg in m_astrStartArgs )
			{
				foreach ( TaskViewContainerBase Container in m_lContainers )
				{
					TaskViewBase Taker = null;
					foreach ( TaskViewBase TaskView in Container.TaskViews )
					{
						if ( TaskView.ProcessStartArg( strArg ) )
						{
							Taker = TaskView;
							break;
						}
					}
					if ( Taker != null )
					{
						SelectContainer( Container );
						Container.SelectedTaskView = Taker;
						break;
					}
				}
			}
		}

		#endregion

		#region Dock windows

		private void InitializeDockWindows( )
		{
			// These names are both the dock window names and the dictionary keys of their
			// captions.
			string[] astrNames = { "dockwindowIndex", "dockwindowViewOptions", "dockwindowMeasParams" };
			m_aDockWindows = new Panel[astrNames.Length];
			m_aDockWindowContents = new Panel[astrNames.Length];
			m_aDockWindowSplitters = new Splitter[astrNames.Length];

			this.SuspendLayout( );
			for ( int i = 0; i < astrNames.Length; i++ )
			{
				Label labelCaption = new Label( );
				labelCaption.Dock = DockStyle.Top;
				labelCaption.Height = 22;
				labelCaption.Padding = new Padding( 5, 4, 0, 0 );
				labelCaption.BackColor = SystemColors.ControlDark;
				labelCaption.ForeColor = Color.White;

				m_aDockWindowContents[i] = new Panel( );
				m_aDockWindowContents[i].Dock = DockStyle.Fill;
				m_aDockWindowContents[i].BackColor = Color.White;

				m_aDockWindows[i] = new Panel( );
				m_aDockWindows[i].Name = astrNames[i];
				m_aDockWindows[i].Visible = false;
				// Content is added before the caption, so the caption is Controls[1], which
				// AssignMultilingualTexts relies on. Because the higher index docks first, the
				// caption sits on top and the content fills the rest.
				m_aDockWindows[i].Controls.Add( m_aDockWindowContents[i] );
				m_aDockWindows[i].Controls.Add( labelCaption );

				m_aDockWindowSplitters[i] = new Splitter( );
				m_aDockWindowSplitters[i].Visible = false;

				// docked in reverse order of the controls: each splitter next to its window
				this.Controls.Add( m_aDockWindowSplitters[i] );
				this.Controls.Add( m_aDockWindows[i] );
				this.Controls.SetChildIndex( m_aDockWindowSplitters[i], 0 );
				this.Controls.SetChildIndex( m_aDockWindows[i], 1 );
			}
			// Final order: panelContainers, splitter 2, window 2, splitter 1, window 1, splitter
			// 0, window 0, then tool bar, menu and status line. The status line, menu and tool bar
			// dock first and take the edges, window 0 is outermost on its side, and
			// panelContainers docks last and fills what remains.
			this.Controls.SetChildIndex( this.panelContainers, 0 );
			ApplyDockWindowSettings( );
			this.ResumeLayout( true );
		}

		private void ApplyDockWindowSettings( )
		{
			for ( int i = 0; i < m_aDockWindows.Length; i++ )
			{
				// Any stored side other than Right becomes Left. The splitter docks on the same
				// side and, because it docks after its window, lies along the window's inner edge.
				DockStyle eSide = ( m_aDockWindowSettings[i].DockSide == ( int )DockStyle.Right ) ? DockStyle.Right : DockStyle.Left;
				m_aDockWindows[i].Dock = eSide;
				m_aDockWindowSplitters[i].Dock = eSide;
				m_aDockWindows[i].Width = m_aDockWindowSettings[i].DockWidth;
			}
		}

		/// <summary>
		/// shows the content in the dock window (index, view options, measurement parameters); null hides it
		/// </summary>
		private void ShowDockWindow( int Index, UserControl Content )
		{
			// Controls.Clear removes the previous content without disposing it.
			m_aDockWindowContents[Index].Controls.Clear( );
			if ( Content != null )
			{
				Content.Dock = DockStyle.Fill;
				m_aDockWindowContents[Index].Controls.Add( Content );
			}
			m_aDockWindows[Index].Visible = ( Content != null );
			m_aDockWindowSplitters[Index].Visible = ( Content != null );
		}

		#endregion

		#region Texts

		private void AssignMultilingualTexts( )
		{
			this.Text = CDictionary.GetDictionaryEntry( "MainFormTitle" );
			// The item names double as dictionary keys.
			foreach ( ToolStripItem Item in new ToolStripItem[] { buttonItemFile, buttonItemFileNew, buttonItemFileOpen,
				buttonItemFileZipExport, buttonItemFileZipImport, buttonItemFilePrinterSettings, buttonItemRestore, buttonItemFileExit } )
			{
				Item.Text = CDictionary.GetDictionaryEntry( Item.Name );
			}
			this.buttonItemFile.ToolTipText = CDictionary.GetDictionaryEntry( "buttonItemFileToolTip" );
			for ( int i = 0; i < m_aDockWindows.Length; i++ )
				m_aDockWindows[i].Controls[1].Text = CDictionary.GetDictionaryEntry( m_aDockWindows[i].Name );

			this.saveFileDialogDatabase.Title = CDictionary.GetDictionaryEntry( "SFDNewDatabase" );
			this.saveFileDialogDatabase.Filter = CDictionary.GetDictionaryEntry( "SFDDatabaseFilter" );
			this.openFileDialogDatabase.Title = CDictionary.GetDictionaryEntry( "OFDOpenDatabase" );
			this.openFileDialogDatabase.Filter = CDictionary.GetDictionaryEntry( "OFDDatabaseFilter" );
		}

		#endregion

		#region Events

		private void RegisterToEvents( )
		{
			CSharedObjects.StatusLineMessageChanged += new StatusLineMessageDelegate( SharedObjects_StatusLineMessageChanged );
			CSharedObjects.StatusLineProgressMarqueeModeChanged += new StatusLineProgressMarqueeModeDelegate( SharedObjects_StatusLineProgressMarqueeModeChanged );

			CSharedObjects.CommManager.Connected += new ConnectedDelegate( CommManager_Connected );
			CSharedObjects.CommManager.NoDeviceFound += new NoDeviceFoundDelegate( CommManager_NoDeviceFound );
			CSharedObjects.CommManager.PortInUse += new PortInUseDelegate( CommManager_PortInUse );
			CSharedObjects.CommManager.PortError += new PortErrorDelegate( CommManager_PortError );
			CSharedObjects.CommManager.ReadTimeout += new ReadTimeoutDelegate( CommManager_ReadTimeout );
			CSharedObjects.CommManager.ReadParseError += new ReadParseErrorDelegate( CommManager_ReadParseError );
			CSharedObjects.CommManager.ResponseQueueOverflow += new ResponseQueueOverflowDelegate( CommManager_ResponseQueueOverflow );
		}

		/// <summary>
		/// Delegates compare equal by target and method, so these new delegate instances remove the
		/// handlers added in RegisterToEvents; otherwise the static events would keep referring to
		/// the closed form.
		/// </summary>
		private void UnregisterFromEvents( )
		{
			CSharedObjects.StatusLineMessageChanged -= new StatusLineMessageDelegate( SharedObjects_StatusLineMessageChanged );
			CSharedObjects.StatusLineProgressMarqueeModeChanged -= new StatusLineProgressMarqueeModeDelegate( SharedObjects_StatusLineProgressMarqueeModeChanged );

			CSharedObjects.CommManager.Connected -= new ConnectedDelegate( CommManager_Connected );
			CSharedObjects.CommManager.NoDeviceFound -= new NoDeviceFoundDelegate( CommManager_NoDeviceFound );
			CSharedObjects.CommManager.PortInUse -= new PortInUseDelegate( CommManager_PortInUse );
			CSharedObjects.CommManager.PortError -= new PortErrorDelegate( CommManager_PortError );
			CSharedObjects.CommManager.ReadTimeout -= new ReadTimeoutDelegate( CommManager_ReadTimeout );
			CSharedObjects.CommManager.ReadParseError -= new ReadParseErrorDelegate( CommManager_ReadParseError );
			CSharedObjects.CommManager.ResponseQueueOverflow -= new ResponseQueueOverflowDelegate( CommManager_ResponseQueueOverflow );
		}

		protected override void OnLoad( EventArgs e )
		{
			base.OnLoad( e );

			// every container is created once, so all of them follow the connection from the start
			foreach ( TaskViewContainerBase Container in m_lContainers )
			{
				// Sized to the panel and made visible only briefly, because CreateControl does not
				// create the handles of hidden controls.
				Container.Size = this.panelContainers.ClientSize;
				Container.Visible = true;
				Container.CreateControl( );
				Container.Visible = false;
			}

			// The start container is the one whose Identifier matches StartWithTVC, or else the
			// first in sorted order; if identifiers repeat, the last match wins.
			TaskViewContainerBase StartContainer = m_lContainers[0];
			foreach ( TaskViewContainerBase Container in m_lContainers )
			{
				if ( Container.Identifier == CApplicationSettings.StartWithTVC )
					StartContainer = Container;
			}
			SelectContainer( StartContainer );
			ProcessStartArgs( );

			// Started only once a container is active, because each tick keeps the timer running
			// only while one is.
			this.timerPollQueues.Enabled = true;
			if ( m_SplashScreen != null )
			{
				m_SplashScreen.Close( );
				m_SplashScreen = null;
			}

			// no database open (none remembered, or it can't be opened): a new one (Yes) or an existing one (No)
			if ( !CSharedObjects.DatasetArchive.IsOpened )
			{
				// Yes opens the save dialog for a new database and No opens the open dialog;
				// cancelling either leaves the program without a database.
				if ( YesNoBox.ShowDialog( CDictionary.GetDictionaryEntry( "YouMustHaveDatabase" ), CDictionary.GetDictionaryEntry( "MainFormTitle" ) ) == DialogResult.Yes )
					buttonItemFileNew_Click( this, EventArgs.Empty );
				else
					buttonItemFileOpen_Click( this, EventArgs.Empty );
			}
		}

		protected override void OnFormClosing( FormClosingEventArgs e )
		{
			base.OnFormClosing( e );
			// Nothing to tear down when the close is already cancelled or no container was ever
			// selected.
			if ( e.Cancel || m_ActiveContainer == null )
				return;
			if ( !m_ActiveContainer.BecomeInactive( ) )
			{
				e.Cancel = true;
				return;
			}
			// With no active container, the timer tick no longer re-enables itself.
			m_ActiveContainer = null;

			// remote off and close the port before the queues are no longer polled
			this.timerPollQueues.Enabled = false;
			CSharedObjects.CommManager.Disconnect( );
			// Polls at most 200 times with 10 ms pauses, about 2 s plus polling time, so the
			// disconnect traffic gets processed; the port is closed afterwards whether or not the
			// manager has finished.
			for ( int i = 0; i < 200 && ( CSharedObjects.CommManager.IsConnected || CSharedObjects.CommManager.IsConnecting ); i++ )
			{
				CSharedObjects.CommManager.PollQueues( );
				System.Threading.Thread.Sleep( 10 );
			}
			CSharedObjects.CommManager.CloseUnderlyingCommLayer( );

			// Settings are saved only after the container has agreed to close and the connection
			// is down.
			SaveSettings( );
			if ( CSharedObjects.DatasetArchive.IsOpened )
				CSharedObjects.DatasetArchive.CloseArchive( );
			UnregisterFromEvents( );
		}

		private void menuItemContainer_Click( object sender, EventArgs e )
		{
			SelectContainer( ( TaskViewContainerBase )( ( ToolStripItem )sender ).Tag );
		}

		private void timerPollQueues_Tick( object sender, EventArgs e )
		{
			// a handler showing a dialog must not be entered again from the dialog's message loop
			this.timerPollQueues.Enabled = false;
			try
			{
				CSharedObjects.CommManager.PollQueues( );
			}
			finally
			{
				// Stays off once the form is disposed or no container is active, for example after
				// OnFormClosing has cleared it.
				this.timerPollQueues.Enabled = !this.IsDisposed && m_ActiveContainer != null;
			}
		}

		private void SharedObjects_StatusLineMessageChanged( string Message )
		{
			this.labelStatusLine.Text = Message;
		}

		private void SharedObjects_StatusLineProgressMarqueeModeChanged( bool Marquee )
		{
			this.progressBarStatusLine.Visible = Marquee;
		}

		#endregion

		#region File menu

		private void buttonItemFile_DropDownOpening( object sender, EventArgs e )
		{
			// Export and import need an open database; this is checked each time the menu opens.
			this.buttonItemFileZipExport.Enabled = CSharedObjects.DatasetArchive.IsOpened;
			this.buttonItemFileZipImport.Enabled = CSharedObjects.DatasetArchive.IsOpened;
		}

		private void buttonItemFileNew_Click( object sender, EventArgs e )
		{
			this.saveFileDialogDatabase.InitialDirectory = CApplicationSettings.DirectoryDatabase;
			if ( this.saveFileDialogDatabase.ShowDialog( this ) == DialogResult.OK )
				OpenDatabase( this.saveFileDialogDatabase.FileName, true );
		}

		private void buttonItemFileOpen_Click( object sender, EventArgs e )
		{
			this.openFileDialogDatabase.InitialDirectory = CApplicationSettings.DirectoryDatabase;
			if ( this.openFileDialogDatabase.ShowDialog( this ) == DialogResult.OK )
				OpenDatabase( this.openFileDialogDatabase.FileName, false );
		}

		private void buttonItemFileZipExport_Click( object sender, EventArgs e )
		{
			// Exports from the database container's current selection; the menu item is enabled
			// only while a database is open.
			TaskViewContainerDatabase Database = m_lContainers.Find( delegate( TaskViewContainerBase c ) { return c is TaskViewContainerDatabase; } ) as TaskViewContainerDatabase;
			Wizard.ShowWizard( CDictionary.GetDictionaryEntry( "WizardZipExportTitle" ), new WSZipExportComplSel( ), new object[] { Database.SelectedDatasetIndices } );
		}

		private void buttonItemFileZipImport_Click( object sender, EventArgs e )
		{
			Wizard.ShowWizard( CDictionary.GetDictionaryEntry( "WizardZipImportTitle" ), new WSZipImportSelectFile( ), null );
		}

		private void buttonItemFilePrinterSettings_Click( object sender, EventArgs e )
		{
			PrinterSettingsForm.ShowDialogStatic( );
		}

		private void buttonItemRestore_Click( object sender, EventArgs e )
		{
			// Restores only the dock layout; the window's size and position are left as they are.
			SetDefaultDockWindowSettings( );
			ApplyDockWindowSettings( );
		}

		private void buttonItemFileExit_Click( object sender, EventArgs e )
		{
			Close( );
		}

		#endregion

		#region Connection: initial commands

		private void EnqueueInitialCmd( CCommand Cmd, ResponseHandlerDelegate Handler )
		{
			// The handler is attached before the command is queued so the response is routed to
			// it; these commands go to NoCmdGroupID, not to a task view's group.
			Cmd.ResponseHandler = Handler;
			CSharedObjects.CommManager.EnqueueCmd( CCommunicationManager.NoCmdGroupID, Cmd );
		}

		/// <summary>
		/// device info, probe info, battery and the clock check; then MainFormInitialCmdsFinished
		/// </summary>
		private void CommManager_Connected( CCommunicationManager sender, ConnectedEventArgs e )
		{
			// The initial commands form a chain: each handler queues the next only when its own
			// response parsed. A parse failure ends the chain, and MainFormInitialCmdsFinished is
			// then not raised. The port of this connection is kept in the settings as the last
			// successful one.
			CApplicationSettings.LastSuccessfulCOMPort = e.PortName;
			if ( e.FirmwareUpdaterVersion != null )
				CSharedObjects.ConnectedDeviceFWUpdaterVersion = e.FirmwareUpdaterVersion;
			EnqueueInitialCmd( new CGetDeviceInfoCmd( ), new ResponseHandlerDelegate( HandleGetDeviceInfo ) );
		}

		private void HandleGetDeviceInfo( CResponse Resp )
		{
			CDeviceInfoResp DeviceInfo = ( CDeviceInfoResp )Resp;
			if ( !DeviceInfo.SuccessfullyParsed )
				return;
			CDeviceCalWarning.DeviceCalWarning( DeviceInfo );
			EnqueueInitialCmd( new CGetProbeInfoCmd( ), new ResponseHandlerDelegate( HandleGetProbeInfo ) );
		}

		private void HandleGetProbeInfo( CResponse Resp )
		{
			CProbeInfoResp ProbeInfo = ( CProbeInfoResp )Resp;
			if ( !ProbeInfo.SuccessfullyParsed )
				return;
			CProbeCalWarning.ProbeCalWarning( ProbeInfo );
			EnqueueInitialCmd( new CGetBatteryCmd( ), new ResponseHandlerDelegate( HandleGetBattery ) );
		}

		private void HandleGetBattery( CResponse Resp )
		{
			CIntegerResp Battery = ( CIntegerResp )Resp;
			if ( !Battery.SuccessfullyParsed )
				return;
			CSharedObjects.BatteryCap = Battery.nParam01;
			// With the clock check off, the chain ends here and MainFormInitialCmdsFinished is
			// raised.
			if ( CApplicationSettings.CheckTimeDeviation )
				EnqueueInitialCmd( new CGetDateCmd( ), new ResponseHandlerDelegate( HandleGetDate ) );
			else
				CSharedObjects.OnMainFormInitialCmdsFinished( EventArgs.Empty );
		}

		private void HandleGetDate( CResponse Resp )
		{
			// Kept until the time response arrives; HandleGetTime combines the two.
			m_DeviceDate = ( ( CDateResp )Resp ).DateParam01;
			EnqueueInitialCmd( new CGetTimeCmd( ), new ResponseHandlerDelegate( HandleGetTime ) );
		}

		/// <summary>
		/// the device clock is set to the PC clock when it deviates more than allowed (after asking, if so set)
		/// </summary>
		private void HandleGetTime( CResponse Resp )
		{
			// Device date and time come from separate responses and are joined here. Example: with
			// AllowedTimeDeviation 60, a device 90 s behind the PC gives |-90| > 60 and a
			// correction, while 30 s gives none.
			DateTime DeviceClock = m_DeviceDate.Date + ( ( CTimeResp )Resp ).TimeParam01.TimeOfDay;
			DateTime PCClock = DateTime.Now;
			if ( Math.Abs( ( DeviceClock - PCClock ).TotalSeconds ) > CApplicationSettings.AllowedTimeDeviation )
			{
				bool fCorrect = true;
				if ( CApplicationSettings.ConfirmTimeCorrection )
				{
					string strQuestion = CDictionary.GetDictionaryEntry( "TimeCorrectionQuestion" );
					strQuestion = strQuestion.Replace( "$01$", DeviceClock.ToString( CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo ) );
					strQuestion = strQuestion.Replace( "$02$", PCClock.ToString( CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo ) );
					fCorrect = ( YesNoBox.ShowDialog( strQuestion, CDictionary.GetDictionaryEntry( "MainFormTitle" ), YesNoBox.teDefaultButton.BUTTON_YES ) == DialogResult.Yes );
				}
				if ( fCorrect )
				{
					// Read again after the possible question, since the user may answer much
					// later. Date and time both come from this one instant, and the date command
					// is queued first.
					PCClock = DateTime.Now;
					CSetDateCmd SetDateCmd = new CSetDateCmd( );
					SetDateCmd.DateParam = PCClock;
					CSetTimeCmd SetTimeCmd = new CSetTimeCmd( );
					SetTimeCmd.TimeParam = PCClock;
					CSharedObjects.CommManager.EnqueueCmd( CCommunicationManager.NoCmdGroupID, SetDateCmd );
					CSharedObjects.CommManager.EnqueueCmd( CCommunicationManager.NoCmdGroupID, SetTimeCmd );
				}
			}
			// Raised whether or not the clock was corrected; at this point the set commands have
			// only been queued.
			CSharedObjects.OnMainFormInitialCmdsFinished( EventArgs.Empty );
		}

		#endregion

		#region Connection: messages

		/// <summary>
		/// Shared by all connection error events: a modal error box showing the text for the given
		/// key.
		/// </summary>
		private void ShowCommMessage( string Key )
		{
			OKBox.ShowDialog( CDictionary.GetDictionaryEntry( Key ), CDictionary.GetDictionaryEntry( "MainFormTitle" ), OKBox.teIcon.ERROR );
		}

		private void CommManager_NoDeviceFound( CCommunicationManager sender, EventArgs e )
		{
			ShowCommMessage( "NoDeviceFound" );
		}

		private void CommManager_PortInUse( CCommunicationManager sender, EventArgs e )
		{
			ShowCommMessage( "CommPortInUse" );
		}

		private void CommManager_PortError( CCommunicationManager sender, EventArgs e )
		{
			ShowCommMessage( "CommPortError" );
		}

		private void CommManager_ReadTimeout( CCommunicationManager sender, EventArgs e )
		{
			ShowCommMessage( "CommReadTimeout" );
		}

		private void CommManager_ReadParseError( CCommunicationManager sender, EventArgs e )
		{
			ShowCommMessage( "CommParseError" );
		}

		private void CommManager_ResponseQueueOverflow( CCommunicationManager sender )
		{
			ShowCommMessage( "ResponseQueueOverflowMsg" );
		}

		#endregion

		#region Dispose and Designer code

		protected override void Dispose( bool disposing )
		{
			if ( disposing && ( components != null ) )
			{
				components.Dispose( );
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent( )
		{
			this.components = new System.ComponentModel.Container( );
			this.menuStripMain = new System.Windows.Forms.MenuStrip( );
			this.buttonItemFile = new System.Windows.Forms.ToolStripMenuItem( );
			this.buttonItemFileNew = new System.Windows.Forms.ToolStripMenuItem( );
			this.buttonItemFileOpen = new System.Windows.Forms.ToolStripMenuItem( );
			this.buttonItemFileZipExport = new System.Windows.Forms.ToolStripMenuItem( );
			this.buttonItemFileZipImport = new System.Windows.Forms.ToolStripMenuItem( );
			this.buttonItemFilePrinterSettings = new System.Windows.Forms.ToolStripMenuItem( );
			this.buttonItemRestore = new System.Windows.Forms.ToolStripMenuItem( );
			this.buttonItemFileExit = new System.Windows.Forms.ToolStripMenuItem( );
			this.barToolBar = new DevComponents.DotNetBar.Bar( );
			this.panelContainers = new System.Windows.Forms.Panel( );
			this.statusStrip = new System.Windows.Forms.StatusStrip( );
			this.labelStatusLine = new System.Windows.Forms.ToolStripStatusLabel( );
			this.progressBarStatusLine = new System.Windows.Forms.ToolStripProgressBar( );
			this.timerPollQueues = new System.Windows.Forms.Timer( this.components );
			this.saveFileDialogDatabase = new System.Windows.Forms.SaveFileDialog( );
			this.openFileDialogDatabase = new System.Windows.Forms.OpenFileDialog( );
			this.menuStripMain.SuspendLayout( );
			this.statusStrip.SuspendLayout( );
			this.SuspendLayout( );
			// 
			// menuStripMain
			// 
			this.menuStripMain.Items.AddRange( new System.Windows.Forms.ToolStripItem[] {
				this.buttonItemFile} );
			this.menuStripMain.Name = "menuStripMain";
			// 
			// buttonItemFile
			// 
			this.buttonItemFile.DropDownItems.AddRange( new System.Windows.Forms.ToolStripItem[] {
				this.buttonItemFileNew,
				this.buttonItemFileOpen,
				new System.Windows.Forms.ToolStripSeparator( ),
				this.buttonItemFileZipExport,
				this.buttonItemFileZipImport,
				new System.Windows.Forms.ToolStripSeparator( ),
				this.buttonItemFilePrinterSettings,
				this.buttonItemRestore,
				new System.Windows.Forms.ToolStripSeparator( ),
				this.buttonItemFileExit} );
			this.buttonItemFile.Name = "buttonItemFile";
			this.buttonItemFile.DropDownOpening += new System.EventHandler( this.buttonItemFile_DropDownOpening );
			// 
			// buttonItemFileNew
			// 
			this.buttonItemFileNew.Name = "buttonItemFileNew";
			this.buttonItemFileNew.Click += new System.EventHandler( this.buttonItemFileNew_Click );
			// 
			// buttonItemFileOpen
			// 
			this.buttonItemFileOpen.Name = "buttonItemFileOpen";
			this.buttonItemFileOpen.Click += new System.EventHandler( this.buttonItemFileOpen_Click );
			// 
			// buttonItemFileZipExport
			// 
			this.buttonItemFileZipExport.Name = "buttonItemFileZipExport";
			this.buttonItemFileZipExport.Click += new System.EventHandler( this.buttonItemFileZipExport_Click );
			// 
			// buttonItemFileZipImport
			// 
			this.buttonItemFileZipImport.Name = "buttonItemFileZipImport";
			this.buttonItemFileZipImport.Click += new System.EventHandler( this.buttonItemFileZipImport_Click );
			// 
			// buttonItemFilePrinterSettings
			// 
			this.buttonItemFilePrinterSettings.Name = "buttonItemFilePrinterSettings";
			this.buttonItemFilePrinterSettings.Click += new System.EventHandler( this.buttonItemFilePrinterSettings_Click );
			// 
			// buttonItemRestore
			// 
			this.buttonItemRestore.Name = "buttonItemRestore";
			this.buttonItemRestore.Click += new System.EventHandler( this.buttonItemRestore_Click );
			// 
			// buttonItemFileExit
			// 
			this.buttonItemFileExit.Name = "buttonItemFileExit";
			this.buttonItemFileExit.Click += new System.EventHandler( this.buttonItemFileExit_Click );
			// 
			// barToolBar
			// 
			this.barToolBar.AutoSize = true;
			this.barToolBar.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
			this.barToolBar.Dock = System.Windows.Forms.DockStyle.Top;
			this.barToolBar.Name = "barToolBar";
			this.barToolBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007;
			// 
			// panelContainers
			// 
			this.panelContainers.BackColor = System.Drawing.Color.White;
			this.panelContainers.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelContainers.Name = "panelContainers";
			// 
			// statusStrip
			// 
			this.statusStrip.Items.AddRange( new System.Windows.Forms.ToolStripItem[] {
				this.labelStatusLine,
				this.progressBarStatusLine} );
			this.statusStrip.MinimumSize = new System.Drawing.Size( 0, 22 );
			this.statusStrip.Name = "statusStrip";
			// 
			// labelStatusLine
			// 
			this.labelStatusLine.Name = "labelStatusLine";
			this.labelStatusLine.Spring = true;
			this.labelStatusLine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// progressBarStatusLine
			// 
			this.progressBarStatusLine.Name = "progressBarStatusLine";
			this.progressBarStatusLine.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
			this.progressBarStatusLine.Visible = false;
			// 
			// timerPollQueues
			// 
			this.timerPollQueues.Interval = 10;
			this.timerPollQueues.Tick += new System.EventHandler( this.timerPollQueues_Tick );
			// 
			// saveFileDialogDatabase
			// 
			this.saveFileDialogDatabase.DefaultExt = "nbd";
			// 
			// MainForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF( 6F, 13F );
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size( 1100, 760 );
			this.Controls.Add( this.panelContainers );
			this.Controls.Add( this.barToolBar );
			this.Controls.Add( this.menuStripMain );
			this.Controls.Add( this.statusStrip );
			this.MainMenuStrip = this.menuStripMain;
			this.Name = "MainForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.menuStripMain.ResumeLayout( false );
			this.menuStripMain.PerformLayout( );
			this.statusStrip.ResumeLayout( false );
			this.statusStrip.PerformLayout( );
			this.ResumeLayout( false );
			this.PerformLayout( );
		}

		#endregion
	}
}
