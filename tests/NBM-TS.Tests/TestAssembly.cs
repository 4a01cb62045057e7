using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using Jalvanor.NBM_TS;

// the program's forms share static state (CSharedObjects, the settings, the open archive)
[assembly: CollectionBehavior(DisableTestParallelization = true)]
[assembly: NBM_TS.Tests.ForgetSharedBoxes]

namespace NBM_TS.Tests
{
	/// <summary>
	/// The program's boxes (OKBox, YesNoBox, AboutBox, ...) keep one window in a static field, made on
	/// the first call's thread: the program's one GUI thread. Tests run on several threads, so each
	/// test starts without them and makes its own.
	/// </summary>
	public class ForgetSharedBoxesAttribute : Xunit.Sdk.BeforeAfterTestAttribute
	{
		public override void Before(MethodInfo methodUnderTest)
		{
			foreach (Type t in typeof(OKBox).Assembly.GetTypes().Concat(typeof(MainForm).Assembly.GetTypes()).Where(t => !t.ContainsGenericParameters))
				foreach (FieldInfo f in t.GetFields(BindingFlags.Static | BindingFlags.NonPublic).Where(f => typeof(Form).IsAssignableFrom(f.FieldType) && !f.IsInitOnly))
					f.SetValue(null, null);
		}
	}
}
