/*
 * Reads the application version once from a file beside the executable, then shows a splash screen
 * and runs the main form, giving both the same version and suffix text. StartSplashScreen has to
 * run before StartMainForm, or the main form gets a null splash screen. While the main form runs,
 * unhandled exceptions go to handlers that trace the error, show a message box and, in most cases,
 * exit.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Windows.Forms;

using Jalvanor.NBM_TS.Diagnostics;

namespace Jalvanor.NBM_TS
{
	public class CApplicationStarter
	{
		/// <summary>
		/// Stays empty unless the version file is read past its four version bytes.
		/// </summary>
		private string m_strAppVersionExt = string.Empty;

		public CApplicationStarter( )
		{
		}

		private SplashScreen m_SplashScreen;
		private Version m_AppVersion;

		private void InitAppVersion( )
		{
			//is already initialized? -> leave
			if ( m_AppVersion != null )
				return;

			FileStream settings = null;
			try
			{
				settings = new FileStream( Application.StartupPath + "\\NBM-TS.ver", FileMode.Open, FileAccess.Read );
				int major = settings.ReadByte( );
				if ( major < 0 )
					major = 0;

				int minor = settings.ReadByte( );
				if ( minor < 0 )
					minor = 0;

				int build = settings.ReadByte( );
				if ( build < 0 )
					build = 0;

				int revision = settings.ReadByte( );
				if ( revision < 0 )
					revision = 0;

				m_AppVersion = new Version( major, minor, build, revision );

				StringBuilder nStr = new StringBuilder( 64 );
				int buff = settings.ReadByte( );
				// A test of > 0 stops both on a zero terminator and on end of stream (-1).
				while ( buff > 0 )
				{
					nStr.Append( ( char )buff );
					buff = settings.ReadByte( );
				}
				m_strAppVersionExt = nStr.ToString( );

				return;
			}
			catch
			{
				// The fallback also marks the version as loaded, so a missing file is not retried.
				m_AppVersion = new Version( 0, 0, 0, 0 );
				return;
			}
			finally
			{
				if ( settings != null )
					settings.Close( );
				settings = null;
			}
		}

		public void StartSplashScreen( )
		{
			InitAppVersion( );

			m_SplashScreen = new SplashScreen( m_AppVersion, m_strAppVersionExt );
			m_SplashScreen.Show( );

			// Lets the splash screen paint before Main carries on with log setup on the same
			// thread.
			Application.DoEvents( );
		}

		public void StartMainForm( string[] args )
		{
			InitAppVersion( );

			MainForm n_MainForm = new MainForm( m_SplashScreen, args, m_AppVersion, m_strAppVersionExt );
			// Both handlers are attached before Application.Run, so errors from the message loop
			// go to Application_ThreadException.
			AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler( CurrentDomain_UnhandledException );
			Application.ThreadException += new System.Threading.ThreadExceptionEventHandler( Application_ThreadException );

			Application.Run( n_MainForm );
		}

		void CurrentDomain_UnhandledException( object sender, UnhandledExceptionEventArgs e )
		{
			// This is an exact type match, so subclasses of ObjectDisposedException take the
			// general path. This branch does not call Application.Exit.
			if ( e.ExceptionObject.GetType( ) == typeof( ObjectDisposedException ) )
			{
				Trace.WriteLine( "USB unplugged" );
				Trace.Flush( );
				MessageBox.Show( "You have unplugged the USB cable\nbefore you have closed the connection.\nThe application will be closed by the Operating System.", "USB unplugged", MessageBoxButtons.OK, MessageBoxIcon.Error );
			}
			else
			{
				Application_ThreadException( null, new System.Threading.ThreadExceptionEventArgs( ( Exception )e.ExceptionObject ) );
			}
		}

		private void Application_ThreadException( object sender, System.Threading.ThreadExceptionEventArgs e )
		{
			Trace.WriteLine( e.Exception.GetType( ).ToString( ) + Environment.NewLine + e.Exception.Message + Environment.NewLine + e.Exception.StackTrace );
			// Flushing before the dialog and Exit makes sure the details reach the log file.
			Trace.Flush( );
			MessageBox.Show( "The application must be closed because of an unexpected error.", "Unexpected error", MessageBoxButtons.OK, MessageBoxIcon.Error );
			Application.Exit( );
		}
	}
}
