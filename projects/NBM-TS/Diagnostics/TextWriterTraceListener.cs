/*
 * A trace listener that writes each message on its own line, prefixed with the local time to the
 * millisecond and a tab. Every Write overload goes through WriteLine, so partial writes also get
 * their own stamped line. The private constructor leaves the static factory as the only way to
 * create one: it opens trace.log, trims it and registers the listener with Trace.
 */
using System;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Windows.Forms;

namespace Jalvanor.NBM_TS.Diagnostics
{
	public class TextWriterTraceListener : System.Diagnostics.TextWriterTraceListener
	{
		private TextWriterTraceListener( Stream stream )
			: base( stream )
		{
		}

		public override void Write( object o )
		{
			WriteLine( o.ToString( ) );
		}

		public override void Write( string message )
		{
			WriteLine( message );
		}

		public override void WriteLine( object o )
		{
			WriteLine( o.ToString( ) );
		}

		public override void WriteLine( string message )
		{
			DateTime CurrDateTime = DateTime.Now;
			string TimeAndDate = CurrDateTime.ToString( "yyyy-MM-dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo );
			// The timestamp has the form yyyy-MM-dd HH:mm:ss.fff, and the invariant culture keeps
			// it the same on every locale.
			TimeAndDate += "." + CurrDateTime.Millisecond.ToString( "000" );
			TimeAndDate += "\t";

			TimeAndDate += message;

			base.WriteLine( TimeAndDate );
		}

		public static void CreateAndAddToTraceListeners( string DirectoryPath )
		{
			try
			{
				// FileShare.None keeps the log locked to this process while the listener holds the
				// stream.
				FileStream fsLog = new FileStream( DirectoryPath + "\\trace.log", FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None );
				// Over 40 KiB, only the last 35 KiB is kept. A 50 KiB log is read from offset 15
				// KiB and rewritten as 35 KiB, which may start partway through a line.
				if ( fsLog.Length > 40 * 1024 )
				{
					byte[] old = new byte[ 35 * 1024 ];
					fsLog.Seek( fsLog.Length - old.Length, SeekOrigin.Begin );
					fsLog.Read( old, 0, old.Length );
					fsLog.SetLength( 0 );
					fsLog.Write( old, 0, old.Length );
				}
				// New entries are appended after any earlier content.
				fsLog.Seek( 0, SeekOrigin.End );
				TextWriterTraceListener nTrcForm = new TextWriterTraceListener( fsLog );
				Trace.Listeners.Add( nTrcForm );
			}
			catch
			{
			}
		}
	}
}
