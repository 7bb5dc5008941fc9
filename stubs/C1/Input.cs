// Stand-in for ComponentOne Input (C1.Win.C1Input): text, numeric, date and label controls holding values typed by DataType (fr-FR text).
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace C1.Win.C1Input
{
    public enum VisualStyle { Custom, System, Office2007Blue, Office2007Black, Office2007Silver, Office2010Blue }
    public enum FormatTypeEnum { DefaultFormat, CustomFormat, UseEditFormat, GeneralNumber, StandardNumber, Currency, Percent, Integer }
    [Flags] public enum NumericInputKeyFlags { None = 0, F9 = 1, Minus = 2, Plus = 4, Decimal = 8, X = 16, Standard = 64 }
    [Flags] public enum PostValidationInheritFlags { None = 0, CaseSensitive = 1 }
    [Flags] public enum DropDownControlButtonFlags { None = 0, DropDown = 1, UpDown = 2 }

    public class Calculator
    {
        public Color BackColor { get; set; }
        public VisualStyle VisualStyle { get; set; }
        public VisualStyle VisualStyleBaseStyle { get; set; }
    }

    public class PostValidation
    {
        public PostValidationInheritFlags Inherit { get; set; }
    }

    internal static class Fmt
    {
        /// <summary>
        /// Every parse and display in these controls uses fr-FR, whatever the thread culture; the
        /// ComponentOne input controls take their culture from their Culture property instead.
        /// </summary>
        internal static readonly CultureInfo Fr = new CultureInfo("fr-FR");

        internal static string Show(object v, FormatTypeEnum ft, string custom)
        {
            if (v == null || v is DBNull) return "";
            if (v is IFormattable f)
            {
                if (!string.IsNullOrEmpty(custom) && ft == FormatTypeEnum.CustomFormat) return f.ToString(custom, Fr);
                switch (ft)
                {
                    case FormatTypeEnum.StandardNumber: return f.ToString("N2", Fr);
                    case FormatTypeEnum.Currency: return f.ToString("C", Fr);
                    case FormatTypeEnum.Percent: return f.ToString("P", Fr);
                    case FormatTypeEnum.Integer: return f.ToString("N0", Fr);
                }
                if (v is DateTime d) return d.ToString(string.IsNullOrEmpty(custom) ? "d" : custom, Fr);
            }
            return Convert.ToString(v, Fr);
        }

        // Text to DataType in fr-FR (a '.' is read as the decimal comma); empty text gives DBNull.Value.
        internal static bool Parse(string text, Type type, out object value)
        {
            value = DBNull.Value;
            var s = (text ?? "").Trim();
            if (type == null || type == typeof(string)) { value = text ?? ""; return true; }
            if (s.Length == 0) return true;
            try
            {
                if (type == typeof(DateTime)) { value = DateTime.Parse(s, Fr); return true; }
                if (type == typeof(bool)) { value = bool.Parse(s); return true; }
                s = s.Replace('.', ',').Replace(" ", "").Replace("\u00a0", "").Replace("\u202f", "").Replace("€", "").Replace("%", "");
                value = Convert.ChangeType(decimal.Parse(s, NumberStyles.Number, Fr), type, Fr);
                return true;
            }
            catch (Exception ex) when (ex is FormatException || ex is OverflowException || ex is InvalidCastException) { return false; }
        }
    }

    public class C1TextBox : TextBox, ISupportInitialize
    {
        object _value = DBNull.Value;
        Type _type = typeof(string);
        bool _dirty, _setting;

        public Type DataType { get => _type; set { _type = value ?? typeof(string); Value = _value; } }
        public FormatTypeEnum FormatType { get; set; }
        public string CustomFormat { get; set; }
        public NumericInputKeyFlags NumericInputKeys { get; set; }
        /// <summary>
        /// This is only stored, and the control is drawn as a plain TextBox, whereas ComponentOne's
        /// input controls paint themselves in the chosen visual style.
        /// </summary>
        public VisualStyle VisualStyleBaseStyle { get; set; }
        public event EventHandler ValueChanged;

        // The text read as DataType; an empty non-text value is DBNull.Value.
        public object Value
        {
            get { if (_type == typeof(string)) return Text; if (_dirty) ValidateText(); return _value; }
            set
            {
                object v = value ?? DBNull.Value;
                if (!(v is DBNull) && _type != typeof(object) && !_type.IsInstanceOfType(v))
                    v = v is string s ? (Fmt.Parse(s, _type, out var p) ? p : DBNull.Value) : Convert.ChangeType(v, _type, Fmt.Fr);
                SetValue(v);
                _setting = true;
                Text = _type == typeof(string) ? Convert.ToString(v) : Fmt.Show(v, FormatType, CustomFormat);
                _setting = false;
                _dirty = false;
            }
        }

        void SetValue(object v)
        {
            bool changed = !Equals(v, _value);
            _value = v;
            if (changed) ValueChanged?.Invoke(this, EventArgs.Empty);
        }

        // Parses the typed text into Value; unreadable text keeps the previous value.
        public bool ValidateText()
        {
            _dirty = false;
            if (!Fmt.Parse(Text, _type, out var v)) return false;
            SetValue(v);
            return true;
        }

        protected override void OnTextChanged(EventArgs e)
        {
            if (!_setting) _dirty = true;
            base.OnTextChanged(e);
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            if (e.KeyChar == '.' && _type != typeof(string) && _type != typeof(DateTime)) e.KeyChar = ',';
            base.OnKeyPress(e);
        }

        protected override void OnValidated(EventArgs e)
        {
            if (_dirty && ValidateText() && !(_value is DBNull) && _type != typeof(string)) Value = _value;
            base.OnValidated(e);
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    public class C1NumericEdit : C1TextBox
    {
        public C1NumericEdit() { DataType = typeof(decimal); TextAlign = HorizontalAlignment.Right; }
        public bool AutoOpen { get; set; }
        /// <summary>
        /// The calculator, AutoOpen, ImagePadding and VisibleButtons are only stored, so no
        /// drop-down calculator or up-down buttons appear, unlike ComponentOne's C1NumericEdit,
        /// which shows these buttons beside the text.
        /// </summary>
        public Calculator Calculator { get; } = new Calculator();
        public PostValidation PostValidation { get; } = new PostValidation();
        public Padding ImagePadding { get; set; }
        public DropDownControlButtonFlags VisibleButtons { get; set; }
    }

    // A date picker whose Value is the date as an Object.
    public class C1DateEdit : DateTimePicker, ISupportInitialize
    {
        public C1DateEdit() { Format = DateTimePickerFormat.Short; }
        public new object Value
        {
            get => base.Value;
            // DBNull.Value throws InvalidCastException here, and null becomes DateTime.MinValue,
            // which the picker rejects as below its MinDate; ComponentOne's C1DateEdit accepts
            // DBNull.Value as an empty date.
            set => base.Value = value is DateTime d ? d : Convert.ToDateTime(value, Fmt.Fr);
        }
        public void BeginInit() { }
        public void EndInit() { }
    }

    // A label showing a value typed by DataType (numbers with two decimals); Nothing shows nothing.
    public class C1Label : Label, ISupportInitialize
    {
        object _value;
        public Type DataType { get; set; } = typeof(string);
        public FormatTypeEnum FormatType { get; set; }
        public string CustomFormat { get; set; }

        public object Value
        {
            get => _value;
            set
            {
                var v = value is DBNull ? null : value;
                if (v != null && DataType != null && DataType != typeof(string) && !DataType.IsInstanceOfType(v))
                    v = v is string s ? (Fmt.Parse(s, DataType, out var p) && !(p is DBNull) ? p : null) : Convert.ChangeType(v, DataType, Fmt.Fr);
                _value = v;
                var ft = FormatType == FormatTypeEnum.DefaultFormat && (v is decimal || v is double || v is float) ? FormatTypeEnum.StandardNumber : FormatType;
                Text = v == null ? "" : v is string str ? str : Fmt.Show(v, ft, CustomFormat);
            }
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
