using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using System.Collections.Generic;
using System.Reflection;
using DevComponents.DotNetBar;

namespace Jalvanor.NBM_TS
{
    /// <summary>
    /// Event data carrying a dataset index; Handled starts as true unless a handler sets it to
    /// false.
    /// </summary>
    public class IndexEventArgs : EventArgs
    {
        private int m_nIndex;
        public bool Handled = true;

        public IndexEventArgs(int Index)
        {
            m_nIndex = Index;
        }

        public int DatasetIndex
        {
            get { return m_nIndex; }
        }
    }

    public class TaskViewContainerAddOns : TaskViewContainerCommBase
    {
        /// <summary>
        /// Static, so the add-on views found by one LoadAddOns call are shared by every container
        /// instance; it stays null until LoadAddOns has run.
        /// </summary>
        private static TaskViewBase[] m_aTaskViews = null;
        private ItemContainer[] m_aToolBarGroups;
        private IContainer components = null;

        public TaskViewContainerAddOns()
        {
            InitializeComponent();
            // Built after InitializeComponent; ToolBarGroups returns this one-entry array.
            m_aToolBarGroups = new ItemContainer[]{
                ribbonBarCommunication};
        }

        /// <summary>
        /// Must run before a container's Load event, because the Load handler only builds tabs from
        /// whatever m_aTaskViews holds at that moment. Returns true only when at least one add-on
        /// view was created.
        /// </summary>
        public static bool LoadAddOns(string AddOnsPath)
        {
            // If directory with add-ons does not exist then return false
            if (!Directory.Exists(AddOnsPath))
                return false;

            // Get all dlls in the directory with add-ons
            string[] aAddOnFullFileNames;
            try
            {
                aAddOnFullFileNames = Directory.GetFiles(AddOnsPath, "*.dll");
            }
            catch
            {
                return false;
            }

            // Maximum 5 add-ons are allowed
            int nAddOnFiles = aAddOnFullFileNames.Length;
            // Only the first five paths returned by GetFiles are examined; with 7 dlls, entries 0
            // to 4 are checked and the other two are ignored.
            if (nAddOnFiles > 5)
                nAddOnFiles = 5;

            if (nAddOnFiles == 0)
                return false;

            // Check all dlls found and see if they reference JalvanorGUISharedNBM
            // Search for classes derived from TaskViewBase or TaskViewDatasetBase in dlls that reference JalvanorGUISharedNBM
            //  - Maximum one class is posible in one dll
            // Create instances of all classes found
            // Convert instances to TaskViewBase
            try
            {
                Assembly asm;
                bool bAddReferences;
                List<TaskViewBase> lstTaskViews = new List<TaskViewBase>(5);
                for (int n = 0; n < nAddOnFiles; n++)
                {
                    // A failure in one dll, such as a bad image, a load error or a constructor
                    // exception, skips that file and moves on to the next.
                    try
                    {
                    bAddReferences = false;
                    // The reflection-only load reads the reference list without running add-on
                    // code; a dll is loaded for execution only when it references
                    // JalvanorGUISharedNBM.
                    asm = Assembly.ReflectionOnlyLoadFrom(aAddOnFullFileNames[n]);
                    foreach (AssemblyName asmname in asm.GetReferencedAssemblies())
                    {
                        if (asmname.Name == "JalvanorGUISharedNBM")
                        {
                            bAddReferences = true;
                            break;
                        }
                    }
                    if (bAddReferences)
                    {
                        asm = Assembly.LoadFile(aAddOnFullFileNames[n]);
                        foreach (Type type in asm.GetTypes())
                        {
                            // Only the direct base type is compared, so a class two levels below
                            // TaskViewBase is not matched; the break keeps at most one view per
                            // dll.
                            if (type.BaseType == typeof(TaskViewBase) || type.BaseType == typeof(TaskViewDatasetBase))
                            {
                                lstTaskViews.Add((TaskViewBase)asm.CreateInstance(type.ToString()));
                                break;
                            }
                        }
                    }
                    }
                    catch
                    {
                    }
                }
                // Replaces any earlier set, even with an empty array when no dll matched, which
                // makes the method return false below.
                m_aTaskViews = lstTaskViews.ToArray();
            }
            catch
            {
            }
            if (m_aTaskViews == null || m_aTaskViews.Length == 0)
                return false;

            return true;
        }

        public override string Caption
        {
            get { return "Add-Ons"; }
        }

        public override int Identifier
        {
            get { return 500; }
        }

        public override ItemContainer[] ToolBarGroups
        {
            get { return m_aToolBarGroups; }
        }

        private void TaskViewContainerAddOns_Load(object sender, EventArgs e)
        {
            // With no loaded add-ons the container shows no tabs.
            if(m_aTaskViews != null && m_aTaskViews.Length > 0)
                CreateTabsAndShowTabControl(m_aTaskViews);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Hooks the Load handler, which is what triggers tab creation from the static add-on list.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.Name = "TaskViewContainerAddOns";
            this.Load += new EventHandler(this.TaskViewContainerAddOns_Load);
            this.ResumeLayout(false);
        }
    }
}
