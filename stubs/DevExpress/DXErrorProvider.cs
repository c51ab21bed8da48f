// Stand-in for DevExpress.XtraEditors.DXErrorProvider: manual validation of IsNotBlank rules,
// shown with a plain ErrorProvider.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace DevExpress.XtraEditors.DXErrorProvider
{
    public enum ValidationMode { Manual, Auto }

    public enum ConditionOperator { IsNotBlank }

    public enum ErrorType { Default, Information, Warning, Critical }

    public class ValidationRuleBase
    {
        public ErrorType ErrorType { get; set; }
        public string ErrorText { get; set; }

        public virtual bool Validate(Control control) { return true; }
    }

    public class ConditionValidationRule : ValidationRuleBase
    {
        public ConditionOperator ConditionOperator { get; set; }

        /// <summary>IsNotBlank: the editor's value (its text where it has none) is neither null nor empty.</summary>
        public override bool Validate(Control control)
        {
            object value = control is TextEdit ? ((TextEdit)control).EditValue
                         : control is LookUpEdit ? ((LookUpEdit)control).EditValue
                         : control.Text;
            return !string.IsNullOrWhiteSpace(Convert.ToString(value));
        }
    }

    /// <summary>
    /// Validate marks every ruled control that fails with its rule's ErrorText. Only a failing
    /// Critical rule makes Validate return false; Information rules just mark.
    /// </summary>
    public class DXValidationProvider : Component, ISupportInitialize
    {
        private readonly Dictionary<Control, ValidationRuleBase> rules = new Dictionary<Control, ValidationRuleBase>();
        private readonly ErrorProvider errorProvider = new ErrorProvider { BlinkStyle = ErrorBlinkStyle.NeverBlink };

        public DXValidationProvider() { }

        public DXValidationProvider(IContainer container) { container.Add(this); }

        public ValidationMode ValidationMode { get; set; }

        public void SetValidationRule(Control control, ValidationRuleBase rule) { rules[control] = rule; }

        public bool Validate()
        {
            bool valid = true;
            foreach (KeyValuePair<Control, ValidationRuleBase> pair in rules)
            {
                bool passed = pair.Value.Validate(pair.Key);
                errorProvider.SetError(pair.Key, passed ? string.Empty : pair.Value.ErrorText);
                if (!passed && pair.Value.ErrorType == ErrorType.Critical) valid = false;
            }
            return valid;
        }

        public void BeginInit() { }
        public void EndInit() { }

        protected override void Dispose(bool disposing)
        {
            if (disposing) errorProvider.Dispose();
            base.Dispose(disposing);
        }
    }
}
