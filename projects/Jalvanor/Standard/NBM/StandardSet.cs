using System;
using System.Collections;
using System.IO;
using System.Diagnostics;
using System.Text;

namespace Jalvanor.Standard.NBM
{
	#region StandardSetClass

	/// <summary>
	/// Базовый класс для операций с файлами, содержащими предельные отношения.
	/// </summary>
	public static class CStandardSet
	{
		#region Static members...

		private static byte[] m_abMagicBytes = new byte[]
			{
				Convert.ToByte('-'), Convert.ToByte(' '), Convert.ToByte('1'), Convert.ToByte('#'),
				Convert.ToByte(' '), Convert.ToByte('2'), Convert.ToByte('3'), Convert.ToByte('2'),
				Convert.ToByte('-'), Convert.ToByte('!'), Convert.ToByte(','), Convert.ToByte('2'),
				Convert.ToByte('3'), Convert.ToByte('#')
			};
		#endregion
		#region Helpers for byte stream load/unload for Standard...

		private static void SaveHelper01(CStandard stnd, BinaryWriter bw )
		{
			bw.Write(stnd.StandardName);
			bw.Write(stnd.EStartFrequency);
			CStandardSegment segm;
			int segmentsCount = stnd.EFieldSegmentsCount;
			bw.Write(segmentsCount);
			for( int c = 0; c < segmentsCount; c++ )
			{
				segm = stnd.GetEFieldSegment(c);
				bw.Write(segm.Frequency);
				bw.Write(segm.Value);
				bw.Write(segm.Steepness);
			}				
			bw.Write(stnd.HStartFrequency);
			segmentsCount = stnd.HFieldSegmentsCount;
			bw.Write(segmentsCount);
			for( int c = 0; c < segmentsCount; c++ )
			{
				segm = stnd.GetHFieldSegment(c);
				bw.Write(segm.Frequency);
				bw.Write(segm.Value);
				bw.Write(segm.Steepness);
			}				

		}
		private static CStandard LoadHelper01( BinaryReader br )
		{
			CStandard stnd = new CStandard();
			stnd.StandardName = br.ReadString();
			stnd.EStartFrequency = br.ReadDouble();
			int segmentsCount = br.ReadInt32();
			CStandardSegment segm;
			for( int c = 0; c < segmentsCount; c++ )
			{
				segm = new CStandardSegment();
				segm.Frequency = br.ReadDouble();
				segm.Value = br.ReadSingle();
				segm.Steepness = br.ReadSingle();
				stnd.AddEFieldSegment(segm);
			}
			stnd.SortEFieldSegments();
			stnd.HStartFrequency = br.ReadDouble();
			segmentsCount = br.ReadInt32();
			for( int c = 0; c < segmentsCount; c++ )
			{
				segm = new CStandardSegment();
				segm.Frequency = br.ReadDouble();
				segm.Value = br.ReadSingle();
				segm.Steepness = br.ReadSingle();
				stnd.AddHFieldSegment(segm);
			}
			stnd.SortHFieldSegments();
			return stnd;
		}

		#endregion
		#region POBSI methods

		/// <summary>
		/// Сохраняет файл предельных отношений, созданных разработчиком.
		/// </summary>
		/// <param name="Path">Путь к файлу.</param>
		/// <param name="Standards">Массив предельных отношений.</param>
		/// <param name="md5">16-байтный код сообщения, записываемый в файл.</param>
		public static void SaveSafetyStandards(string Path, CStandard[] Standards, byte[] md5)
		{
			if (Standards==null) 
			{
				Trace.WriteLine("0008");
				Trace.Flush();
				Standards = new CStandard[0];
			}
			
			BinaryWriter bw = null;

			try 
			{
				bw = new BinaryWriter(new FileStream(Path, FileMode.Create, FileAccess.Write, FileShare.None), Encoding.Unicode);	
			} 
			catch (Exception e) 
			{
				Trace.WriteLine("0009\t" + e.GetType().ToString());
				Trace.Flush();
				throw;
			}

			if (bw == null) return;

			try
			{
				bw.Write(m_abMagicBytes);
				bw.Write(md5);

				foreach (CStandard stnd in Standards)
					SaveHelper01(stnd, bw);
			}
			finally
			{
				bw.Close();
			}
		}
		/// <summary>
		/// Загружает файл предельных отношений, созданных разработчиком.
		/// </summary>
		/// <param name="Path">Путь к файлу.</param>
		/// <param name="md5">
		/// Возвращается 16-байтный код сообщения, прочитанный из файла <paramref name="Path"/>.
		/// </param>
		/// <returns>Массив предельных отношений.</returns>
		public static CStandard[] LoadSafetyStandards(string Path, out byte[] md5 )
		{
			BinaryReader br = null;

			try 
			{
				br = new BinaryReader(new FileStream(Path, FileMode.Open, FileAccess.Read, FileShare.Read), Encoding.Unicode);	
			} 
			catch (Exception e) 
			{
 				Trace.WriteLine("0005\t" + e.GetType().ToString());
				Trace.Flush();
				throw new FileNotValidException();
			}

			ArrayList stnds = new ArrayList(60);

			try
			{
				for( int c = 0; c < m_abMagicBytes.Length; c++ )
					if (br.ReadByte() != m_abMagicBytes[c])
					{
						Trace.WriteLine("0006");
						Trace.Flush();
						throw new FileNotValidException();
					}
				
				md5 = br.ReadBytes(16);
				while( br.BaseStream.Position < br.BaseStream.Length )
					stnds.Add(LoadHelper01(br));				
			}
			catch
			{
				Trace.WriteLine("0007");
				Trace.Flush();
				throw new FileNotValidException();
			}
			finally
			{
				if (br != null) br.Close();
			}
			if (stnds.Count > 0)
				return (CStandard[])stnds.ToArray(typeof(CStandard));
			else return null;
		}

		#endregion
		#region USER methods

		private static string GetValidUserStandardFileName(string StndName)
		{
			char[] achInvalid = Path.GetInvalidFileNameChars();
			string name = StndName + ".nbs";
			if (name.IndexOfAny(achInvalid) != -1) 
			{
				foreach( char c in achInvalid )
					name = name.Replace(c, '_');
			}
			return name;
		}

		/// <summary>
		/// Сохраняет файлы предельных отношений, созданных пользователем, в заданном каталоге.
		/// </summary>
		/// <param name="Path">
		/// Путь к каталогу.
		/// Каждые предельные отношения пользователя сохраняются как 
		/// отдельный файл с именем #.NBS, где # - имя предельных отношений. 
		/// Если в имени присутствуют недопустимые для имени файла символы, 
		/// они заменяются на '_'.
		/// </param>
		/// <param name="Standards">
		/// Массив предельных отношений.
		/// </param>
		public static void SaveUserStandards(string Path, CStandard [] Standards )
		{
			string sPath;
			try 
			{
				sPath = System.IO.Path.GetFullPath(Path);
				sPath += @"\";
			}
			catch
			{
				Trace.WriteLine("0011");
				Trace.Flush();
				throw;
			}

			try
			{
				//Удаляем старые файлы, их могло быть больше, чем сейчас.
				string [] files = Directory.GetFiles(sPath, "USER*.nbs", SearchOption.TopDirectoryOnly);
				foreach (string file in files)
					File.Delete(file);
			}
			catch (Exception e)
			{
				Trace.WriteLine("0082\t" + e.GetType().ToString());
				Trace.Flush();
				throw;
			}

			if (Standards == null)
			{
				Trace.WriteLine("0010");
				Trace.Flush();
				return;
			}

			BinaryWriter bw = null;
			Exception eFailed = null;
			
			string fileName;
			
			foreach( CStandard stnd in Standards )
			{
				fileName = sPath + GetValidUserStandardFileName(stnd.StandardName);

				
				try 
				{
					bw = new BinaryWriter(new FileStream(fileName, FileMode.Create, FileAccess.Write, FileShare.None), Encoding.Unicode);
				}
				catch (Exception e)
				{
					Trace.WriteLine("0012\t" + e.GetType().ToString());
					Trace.Flush();
					eFailed = e;
					continue;
				}
				
				try
				{
					bw.Write(m_abMagicBytes);
					SaveHelper01(stnd, bw);
				}
				finally
				{
					bw.Close();
				}
			}

			// the others are written; a file that could not be created is reported
			if (eFailed != null)
				throw eFailed;
		}
		/// <summary>
		/// Загружает файлы предельных отношений, созданных пользователем из заданного каталога.
		/// </summary>
		/// <param name="Path">
		/// Путь к каталогу с файлами предельных отношений пользователя.
		/// </param>
		/// <returns>Массив предельных отношений.</returns>
		public static CStandard[] LoadUserStandards(string Path)
		{
			string [] files;
			try
			{
				files = Directory.GetFiles(Path, "USER*.nbs", SearchOption.TopDirectoryOnly);
			}
			catch
			{
				Trace.WriteLine("0013");
				Trace.Flush();
				return null;
			}
			BinaryReader br = null;
			ArrayList stnds = new ArrayList(60);
			
			foreach (string str in files)
			{
				try
				{
					br = new BinaryReader(new FileStream(str, FileMode.Open, FileAccess.Read, FileShare.Read), Encoding.Unicode);	
					for( int c = 0; c < m_abMagicBytes.Length; c++ )
						if (br.ReadByte() != m_abMagicBytes[c])
							throw new Exception();
					stnds.Add(LoadHelper01(br));
				}
				catch
				{
					Trace.WriteLine("0014");
					Trace.Flush();
				}
								
				if (br != null) br.Close();
				br = null;
			}
			if (stnds.Count > 0)
				return (CStandard[])stnds.ToArray(typeof(CStandard));
			else return null;
		}

		#endregion
	}
	#endregion
	#region Exceptions

	/// <summary>
	/// Исключение - файл предназначен не для этой программы.
	/// </summary>
	public class FileNotValidException : Exception
	{
		/// <summary>
		/// Конструктор по умолчанию.
		/// </summary>
		public FileNotValidException() : base()
		{}
	}

	#endregion
}
