// Stand-in for the commercial DevComponents DotNetBar control library, written only with the members this project calls.
// Shown as a drop-down list; the selection events are raised with the item as sender.
using System;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public class ComboBoxItem : BaseItem
    {
        public ComboBoxItem() : base(new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList })
        {
            Combo.SelectedIndexChanged += (s, e) => SelectedIndexChanged?.Invoke(this, e);
        }

        private ComboBox Combo
        {
            get { return (ComboBox)Control; }
        }

        /// <summary>The item's caption (not the selected text).</summary>
        public override string Text { get; set; }

        /// <summary>The text shown in the drop-down list (the selected entry).</summary>
        public string ControlText
        {
            get { return Combo.Text; }
        }

        public int ComboWidth
        {
            get { return Combo.Width; }
            set { Combo.Width = value; }
        }

        public int ItemHeight
        {
            get { return Combo.ItemHeight; }
            set { Combo.ItemHeight = value; }
        }

        public ComboBox.ObjectCollection Items
        {
            get { return Combo.Items; }
        }

        public object SelectedItem
        {
            get { return Combo.SelectedItem; }
            set { Combo.SelectedItem = value; }
        }

        public int SelectedIndex
        {
            get { return Combo.SelectedIndex; }
            set { Combo.SelectedIndex = value; }
        }

        public event EventHandler SelectedIndexChanged;
    }
}
