/*
 * Sets up Windows Forms rendering and shows the splash first. It then creates a diagnostics folder
 * under the user's documents, attaches the file trace listener and logs a separator with the OS
 * and runtime versions. Finally it hands the arguments to the main form.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using System.IO;


namespace Jalvanor.NBM_TS
{
	public static class ProgramStart
	{
		[STAThread]
		private static void Main( string[] args )
		{
			Application.EnableVisualStyles( );
			Application.SetCompatibleTextRenderingDefault( false );

			CApplicationStarter starter = new CApplicationStarter( );
			starter.StartSplashScreen( );

			//system log
			string m_strDiagnosticspath = Environment.GetFolderPath( Environment.SpecialFolder.Personal ) + @"\JalvanorSafety\NBM-TS";
			if ( !Directory.Exists( m_strDiagnosticspath ) )
				Directory.CreateDirectory( m_strDiagnosticspath );
			// The listener must be attached before these writes for them to reach trace.log.
			Diagnostics.TextWriterTraceListener.CreateAndAddToTraceListeners( m_strDiagnosticspath );
			Trace.WriteLine( "---------------------------------------------------" );
			Trace.WriteLine( Environment.OSVersion.VersionString );
			Trace.WriteLine( "Microsoft .NET Framework " + Environment.Version.ToString( ) );
			Trace.Flush( );

			starter.StartMainForm( args );
		}
	}
}
