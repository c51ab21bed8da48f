// Stand-in for the DevExpress editors (DevExpress.XtraEditors): plain Windows Forms controls with
// the members that the programs call.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    public class SimpleButton : Button { }

    public class LabelControl : Label
    {
        public LabelControl() { AutoSize = true; }
    }

    public class GroupControl : GroupBox, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>
    /// EditValue is null until it is set or text is typed; setting it shows its text, typing makes
    /// it the typed string.
    /// </summary>
    public class TextEdit : TextBox
    {
        private object editValue;
        private bool showingValue;

        public TextEdit() { Properties = new RepositoryItemTextEdit(this); }

        public RepositoryItemTextEdit Properties { get; }

        public object EditValue
        {
            get { return editValue; }
            set
            {
                editValue = value;
                showingValue = true;
                Text = value == null ? string.Empty : value.ToString();
                showingValue = false;
            }
        }

        protected override void OnTextChanged(EventArgs e)
        {
            if (!showingValue) editValue = Text;
            base.OnTextChanged(e);
        }
    }

    public class MemoEdit : TextEdit
    {
        public MemoEdit()
        {
            Multiline = true;
            AcceptsReturn = true;
            ScrollBars = ScrollBars.Vertical;
        }
    }

    public class ButtonEdit : TextEdit
    {
        public ButtonEdit() { Properties = new RepositoryItemButtonEdit(this); }

        public new RepositoryItemButtonEdit Properties { get; }
    }

    public class CheckEdit : CheckBox
    {
        public CheckEdit() { Properties = new RepositoryItemCheckEdit(this); }

        public RepositoryItemCheckEdit Properties { get; }
    }

    /// <summary>
    /// Shows the DisplayMember of its DataSource rows; EditValue is the ValueMember value of the
    /// chosen row, and setting it chooses that row.
    /// </summary>
    public class LookUpEdit : ComboBox
    {
        public LookUpEdit()
        {
            DropDownStyle = ComboBoxStyle.DropDownList;
            Properties = new RepositoryItemLookUpEdit(this);
        }

        public RepositoryItemLookUpEdit Properties { get; }

        public object EditValue
        {
            get { return SelectedIndex < 0 ? null : FilterItemOnProperty(Items[SelectedIndex], ValueMember); }
            set
            {
                SelectedIndex = -1;
                for (int i = 0; i < Items.Count; i++)
                    if (Equals(FilterItemOnProperty(Items[i], ValueMember), value)) SelectedIndex = i;
            }
        }
    }

    public class ProgressBarControl : ProgressBar
    {
        public ProgressBarControl() { Properties = new RepositoryItemProgressBar(this); }

        public RepositoryItemProgressBar Properties { get; }

        public int Position
        {
            get { return Value; }
            set { Value = value; }
        }
    }
}

namespace DevExpress.XtraEditors.Controls
{
    public enum ButtonPredefines { Ellipsis, Combo }

    public class EditorButton
    {
        public EditorButton() : this(ButtonPredefines.Ellipsis) { }
        public EditorButton(ButtonPredefines kind) { Kind = kind; }

        public ButtonPredefines Kind { get; }
    }

    public class EditorButtonCollection : List<EditorButton> { }
}

namespace DevExpress.XtraEditors.Repository
{
    /// <summary>The settings object behind an editor's Properties; they act on the editor itself.</summary>
    public class RepositoryItem : ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class RepositoryItemTextEdit : RepositoryItem
    {
        private readonly TextBox owner;

        public RepositoryItemTextEdit(TextBox owner) { this.owner = owner; }

        public char PasswordChar
        {
            get { return owner.PasswordChar; }
            set { owner.PasswordChar = value; }
        }
    }

    public class RepositoryItemButtonEdit : RepositoryItemTextEdit
    {
        public RepositoryItemButtonEdit(TextBox owner) : base(owner) { }

        /// <summary>
        /// The buttons are kept in a list but never drawn, and there is no ButtonClick event,
        /// unlike DevExpress, where each EditorButton appears beside the text and raises
        /// ButtonClick.
        /// </summary>
        public EditorButtonCollection Buttons { get; } = new EditorButtonCollection();
    }

    public class RepositoryItemCheckEdit : RepositoryItem
    {
        private readonly CheckBox owner;

        public RepositoryItemCheckEdit(CheckBox owner) { this.owner = owner; }

        public string Caption
        {
            get { return owner.Text; }
            set { owner.Text = value; }
        }
    }

    public class RepositoryItemLookUpEdit : RepositoryItem
    {
        private readonly ComboBox owner;

        public RepositoryItemLookUpEdit(ComboBox owner) { this.owner = owner; }

        public EditorButtonCollection Buttons { get; } = new EditorButtonCollection();

        public object DataSource
        {
            get { return owner.DataSource; }
            set { owner.DataSource = value; owner.SelectedIndex = -1; }
        }

        public string DisplayMember
        {
            get { return owner.DisplayMember; }
            set { owner.DisplayMember = value; }
        }

        public string ValueMember
        {
            get { return owner.ValueMember; }
            set { owner.ValueMember = value; owner.SelectedIndex = -1; }
        }

        /// <summary>A combo box shows nothing while no row is chosen.</summary>
        public string NullText { get; set; }
    }

    public class RepositoryItemProgressBar : RepositoryItem
    {
        private readonly ProgressBar owner;

        public RepositoryItemProgressBar(ProgressBar owner) { this.owner = owner; }

        public int Step
        {
            get { return owner.Step; }
            set { owner.Step = value; }
        }

        /// <summary>
        /// Only stored, so the bar here shows no text, while a DevExpress progress bar can show its
        /// progress as text, as a percentage when PercentView is set.
        /// </summary>
        public bool PercentView { get; set; }

        public int Minimum
        {
            get { return owner.Minimum; }
            set { owner.Minimum = value; }
        }

        public int Maximum
        {
            get { return owner.Maximum; }
            set { owner.Maximum = value; }
        }
    }
}
