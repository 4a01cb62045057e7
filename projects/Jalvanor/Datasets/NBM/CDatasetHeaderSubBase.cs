/*
 * Defines the two-phase stream format used by every header: a common part followed by a
 * type-specific part, each supplied by a derived class. SerializeToStream and
 * DeserializeFromStream call the two halves in the same order, so a stream written by one instance
 * reads back into another instance of the same type. The Set* helpers give the properties a single
 * path for assignment.
 */
using System;
using System.IO;
using System.Diagnostics;
using Jalvanor.Constants.NBM;

namespace Jalvanor.Datasets.NBM
{
	/// <summary>
	/// Base stuff for all common header elements
	/// </summary>
	public abstract class CDatasetHeaderSubBase
	{
		#region serialization
		protected abstract void SerializeCommonPart(BinaryWriter bw);
		protected abstract void SerializeSpecialPart(BinaryWriter bw);
		protected abstract void DeserializeCommonPart(BinaryReader br);
		protected abstract void DeserializeSpecialPart(BinaryReader br);

		#region property setters
		/// <summary>
		/// Each setter only assigns the value; none of them validates it or raises a notification.
		/// </summary>
		protected void SetDateTime(ref DateTime Field, DateTime Value)
		{ 
			Field = Value; 
		}

		protected void SetTimeSpan(ref TimeSpan Field, TimeSpan Value)
		{ 
			Field = Value; 
		}

		protected void SetString(ref string Field, string Value)
		{ 
			Field = Value; 
		}

		protected void SetDouble(ref double Field, double Value)
		{ 
			Field = Value; 
		}

		protected void SetSingle(ref float Field, float Value)
		{ 
			Field = Value; 
		}

		protected void SetEnum(ref teNBM Field, teNBM Value)
		{ 
			Field = Value; 
		}

		protected void SetInt32(ref int Field, int Value)
		{ 
			Field = Value; 
		}
		#endregion property setters

		//--------------------------------------------------------------------------------
		// NAME         : SerializeToStream
		// ACCESS       : public
		// SYNTAX       : void SerializeToStream(BinaryWriter)
		// DESCRIPTION  : Serializes object data to byte stream
		//--------------------------------------------------------------------------------
		public void SerializeToStream(BinaryWriter TargetStream)
		{
			// The common part must come first, because DeserializeFromStream reads it before the
			// special part.
			SerializeCommonPart(TargetStream);
			SerializeSpecialPart(TargetStream);
		}

		//-----------------------------------------------------------------------------------
		// NAME         : DeserializeFromStream
		// ACCESS       : protected
		// SYNTAX       : void DeserializeFromStream(BinaryReader)
		// DESCRIPTION  : Deserializes byte stream and initializes object data
		//-----------------------------------------------------------------------------------
		protected void DeserializeFromStream(BinaryReader SourceStream)
		{
			// Each phase is wrapped separately, so the trace tag shows whether the common part or
			// the special part failed before the exception passes on to the caller.
			try
			{
				DeserializeCommonPart(SourceStream);
			}
			catch (Exception ex)
			{
				// Logs a fixed tag and the exception type name, separated by a tab, then rethrows
				// so that construction still fails.
				Trace.WriteLine("0038" + "\t" + ex.GetType().ToString());
				throw ex;
			}

			try
			{
				DeserializeSpecialPart(SourceStream);
			}
			catch (Exception ex)
			{
				Trace.WriteLine("0039" + "\t" + ex.GetType().ToString());
				throw ex;
			}

		}
		#endregion serialization
	}
}
