// Stand-in for ComponentOne DataObjects (C1.Data): C1DataSet fills table views over System.Data.SqlClient, C1DataView sorts, filters, finds and binds.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace C1.Data
{
    /// <summary>
    /// Keeps one DataTable per table view name, created the first time it is asked for, and reloads
    /// it when Fill is called. Fill raises BeforeFill once so handlers can add WHERE conditions,
    /// then queries each requested view and resets every C1DataView registered under that name. A
    /// C1DataView registers with its data set through the DataSet property and wraps a DataView of
    /// the matching table. Its Sort is held back until the table has the named columns, and a
    /// RowFilter the DataView rejects is replaced by no filter. Find uses a lookup cache built from
    /// the sort columns. That cache is dropped on each refill, sort or filter change and row
    /// change. The cache is filled from the last row back, so the lowest matching index wins.
    /// </summary>
    public delegate void FillEventHandler(object sender, FillEventArgs e);

    public class FillEventArgs : EventArgs
    {
        public FilterConditions Filter { get; } = new FilterConditions();
    }

    // One SQL WHERE fragment restricting one table view.
    public class FilterCondition
    {
        public FilterCondition(C1DataSet dataSet, string tableViewName, string condition)
        {
            DataSet = dataSet;
            TableViewName = tableViewName ?? "";
            Condition = condition ?? "";
        }
        public C1DataSet DataSet { get; }
        public string TableViewName { get; }
        public string Condition { get; }
    }

    public class FilterConditions : Collection<FilterCondition> { }

    public class C1DataSet : Component, ISupportInitialize
    {
        readonly Dictionary<string, C1DataTable> _tables = new Dictionary<string, C1DataTable>(StringComparer.OrdinalIgnoreCase);
        internal readonly List<C1DataView> Views = new List<C1DataView>();

        public string Name { get; set; }
        public string DataSetDef { get; set; }
        public string DataLibrary { get; set; }
        public string DataLibraryUrl { get; set; }
        public string SchemaClassName { get; set; }
        public object SchemaDef { get; set; }
        public bool FillOnRequest { get; set; }
        public bool EnforceConstraints { get; set; }
        public CultureInfo Locale { get; set; }
        public Control BindingContextCtrl { get; set; }

        public event FillEventHandler BeforeFill;

        public void BeginInit() { }
        public void EndInit() { }

        internal C1DataTable GetTable(string name)
        {
            if (!_tables.TryGetValue(name, out var t))
            {
                var dt = new DataTable(name);
                if (Locale != null) dt.Locale = Locale;
                _tables[name] = t = new C1DataTable(dt);
            }
            return t;
        }

        public void Clear()
        {
            foreach (var t in _tables.Values) t.Table.Clear();
        }

        public void Fill() => DoFill(null, null);
        public void Fill(string tableViewName) => DoFill(null, new[] { tableViewName });
        public void Fill(string[] tableViewNames) => DoFill(null, tableViewNames);
        public void Fill(FilterCondition filter, bool recreate) => DoFill(new[] { filter }, null);
        public void Fill(FilterConditions filters, bool recreate) => DoFill(filters, null);
        public void Fill(FilterConditions filters, string tableViewName) => DoFill(filters, new[] { tableViewName });
        public void Fill(FilterConditions filters, string[] tableViewNames) => DoFill(filters, tableViewNames);

        // Raises BeforeFill once, then reloads each named view (all views when none is named) with
        // SELECT * FROM dbo.<view> WHERE <its conditions joined by AND>.
        void DoFill(IEnumerable<FilterCondition> filters, string[] names)
        {
            var e = new FillEventArgs();
            if (filters != null) foreach (var f in filters) if (f != null) e.Filter.Add(f);
            BeforeFill?.Invoke(this, e);
            var list = names != null ? names.Where(n => !string.IsNullOrEmpty(n)).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
                : Views.Select(v => v.Key).Concat(_tables.Keys).Where(n => n != "").Distinct(StringComparer.OrdinalIgnoreCase).ToList();
            if (list.Count == 0) return;
            using (var cn = new SqlConnection(GetConnectionString()))
            {
                cn.Open();
                foreach (var name in list)
                {
                    var where = e.Filter.Where(f => string.Equals(f.TableViewName, name, StringComparison.OrdinalIgnoreCase) && f.Condition.Trim() != "")
                        .Select(f => "(" + f.Condition + ")").ToList();
                    var sql = "SELECT * FROM dbo." + name + (where.Count > 0 ? " WHERE " + string.Join(" AND ", where) : "");
                    var t = GetTable(name).Table;
                    t.Clear();
                    using (var da = new SqlDataAdapter(sql, cn)) da.Fill(t);
                    foreach (var v in Views.Where(v => string.Equals(v.Key, name, StringComparison.OrdinalIgnoreCase)).ToList()) v.Apply(true);
                }
            }
        }

        // The schema class (SchemaClassName) is looked for among the loaded assemblies, then in the
        // application folder's assemblies whose file name contains DataLibrary. It is created with
        // its parameterless constructor; its public String property ConnectionString is read.
        string GetConnectionString()
        {
            var name = SchemaClassName ?? "";
            Type type = AppDomain.CurrentDomain.GetAssemblies().Select(a => a.GetType(name, false)).FirstOrDefault(t => t != null);
            if (type == null && !string.IsNullOrEmpty(DataLibrary))
            {
                foreach (var f in Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll"))
                {
                    if (Path.GetFileName(f).IndexOf(DataLibrary, StringComparison.OrdinalIgnoreCase) < 0) continue;
                    type = Assembly.LoadFrom(f).GetType(name, false);
                    if (type != null) break;
                }
            }
            if (type == null) throw new InvalidOperationException("C1DataSet " + Name + ": schema class '" + name + "' not found.");
            var p = type.GetProperty("ConnectionString", BindingFlags.Public | BindingFlags.Instance);
            if (p == null) throw new InvalidOperationException("Schema class '" + name + "' has no public ConnectionString property.");
            return (string)p.GetValue(Activator.CreateInstance(type));
        }
    }

    public class C1DataTable
    {
        internal readonly DataTable Table;
        internal C1DataTable(DataTable t) { Table = t; }

        // An aggregate over every row of the table; an empty table (or an empty result) gives 0.
        public object Compute(string expression, Type resultType, string filter)
        {
            object r = Table.Rows.Count == 0 ? null : Table.Compute(expression, filter ?? "");
            if (Vals.IsNull(r)) r = 0;
            return resultType == null ? r : Convert.ChangeType(r, resultType, CultureInfo.CurrentCulture);
        }
    }

    public class C1DataRow
    {
        internal readonly DataRowView View;
        internal C1DataRow(DataRowView v) { View = v; }

        // Column names ignore case; SQL NULL reads as DBNull.Value.
        public object this[string columnName]
        {
            get => View[columnName];
            set => View[columnName] = value ?? DBNull.Value;
        }
        public void EndEdit() => View.EndEdit();
    }

    // The rows of one table view of a C1DataSet, sorted and filtered, as a bindable list.
    public class C1DataView : Component, ISupportInitialize, IBindingList, ITypedList
    {
        readonly DataTable _empty = new DataTable("empty");
        DataView _dv;
        C1DataSet _ds;
        string _tvn = "", _tn = "", _sort = "", _filter = "";
        bool _allowNew = true, _allowDelete = true, _readOnly;
        Dictionary<string, int> _find;

        public C1DataView() { _dv = new DataView(_empty); _dv.ListChanged += OnInnerChanged; }

        public bool AutoRefresh { get; set; } = true;
        public Control BindingContextCtrl { get; set; }
        public bool AllowAddNew { get => _allowNew; set { _allowNew = value; _dv.AllowNew = value; } }
        public bool AllowDelete { get => _allowDelete; set { _allowDelete = value; _dv.AllowDelete = value; } }
        public bool ReadOnly { get => _readOnly; set { _readOnly = value; _dv.AllowEdit = !value; } }

        public C1DataSet DataSet
        {
            get => _ds;
            set { _ds?.Views.Remove(this); _ds = value; _ds?.Views.Add(this); Rebind(); }
        }
        public string TableViewName { get => _tvn; set { _tvn = value ?? ""; Rebind(); } }
        public string TableName { get => _tn; set { _tn = value ?? ""; Rebind(); } }
        internal string Key => _tvn != "" ? _tvn : _tn;

        public string Sort { get => _sort; set { _sort = value ?? ""; Apply(false); } }
        public string RowFilter { get => _filter; set { _filter = value ?? ""; Apply(false); } }

        public C1DataTable DataTable => _ds != null && Key != "" ? _ds.GetTable(Key) : new C1DataTable(_dv.Table);

        public int Count => _dv.Count;
        public C1DataRow this[int index] => new C1DataRow(_dv[index]);

        public void BeginInit() { }
        public void EndInit() { }

        void Rebind()
        {
            var t = _ds != null && Key != "" ? _ds.GetTable(Key).Table : _empty;
            if (_dv.Table != t)
            {
                _dv.ListChanged -= OnInnerChanged;
                _dv = new DataView(t) { AllowNew = _allowNew, AllowDelete = _allowDelete, AllowEdit = !_readOnly };
                _dv.ListChanged += OnInnerChanged;
            }
            Apply(true);
        }

        // Sort and RowFilter wait until the table has the columns they name (after its first fill).
        internal void Apply(bool reset)
        {
            var cols = _dv.Table.Columns;
            var keys = SortKeys();
            var sort = keys.All(k => cols.Contains(k)) ? _sort : "";
            if (_dv.Sort != sort) _dv.Sort = sort;
            string filter = _filter;
            if (_dv.RowFilter != filter)
            {
                try { _dv.RowFilter = filter; }
                catch (Exception ex) when (ex is EvaluateException || ex is SyntaxErrorException) { _dv.RowFilter = ""; }
            }
            _find = null;
            if (reset) Notify(new ListChangedEventArgs(ListChangedType.Reset, -1));
        }

        List<string> SortKeys() => _sort.Split(',').Select(k => k.Trim()).Where(k => k != "")
            .Select(k => { var p = k.Split(' ')[0].Trim(); return p.Trim('[', ']'); }).ToList();

        void OnInnerChanged(object s, ListChangedEventArgs e)
        {
            _find = null;
            Notify(e);
        }

        // True while the view tells its bound controls that its rows changed.
        internal bool Notifying { get; private set; }

        void Notify(ListChangedEventArgs e)
        {
            Notifying = true;
            try { ListChanged?.Invoke(this, e); } finally { Notifying = false; }
        }

        public C1DataRow AddNew() => new C1DataRow(_dv.AddNew());

        // Searches the sort columns (one key or one per sort column, in order); -1 when absent.
        public int Find(object key) => Find(key is object[] a ? a : new[] { key });
        public int Find(object[] keys)
        {
            var sk = SortKeys();
            if (sk.Count == 0) throw new InvalidOperationException("C1DataView.Find needs a Sort.");
            if (_find == null)
            {
                _find = new Dictionary<string, int>();
                var idx = sk.Select(k => _dv.Table.Columns[k]?.Ordinal ?? -1).ToArray();
                for (int i = _dv.Count - 1; i >= 0; i--)
                {
                    var row = _dv[i];
                    var parts = idx.Select(c => c < 0 ? "\0" : Vals.Key(row[c])).ToArray();
                    for (int n = 1; n <= parts.Length; n++) _find[n + ":" + string.Join("\u0001", parts.Take(n))] = i;
                }
            }
            var k2 = keys.Length + ":" + string.Join("\u0001", keys.Select(Vals.Key));
            return _find.TryGetValue(k2, out var r) ? r : -1;
        }

        // IBindingList / ITypedList: the items are C1DataRow objects with one property per column.
        public event ListChangedEventHandler ListChanged;
        object IBindingList.AddNew() => AddNew();
        bool IBindingList.AllowEdit => _dv.AllowEdit;
        bool IBindingList.AllowNew => _dv.AllowNew;
        bool IBindingList.AllowRemove => _dv.AllowDelete;
        bool IBindingList.SupportsChangeNotification => true;
        bool IBindingList.SupportsSearching => true;
        bool IBindingList.SupportsSorting => false;
        bool IBindingList.IsSorted => false;
        PropertyDescriptor IBindingList.SortProperty => null;
        ListSortDirection IBindingList.SortDirection => ListSortDirection.Ascending;
        void IBindingList.AddIndex(PropertyDescriptor property) { }
        void IBindingList.ApplySort(PropertyDescriptor property, ListSortDirection direction) => throw new NotSupportedException();
        void IBindingList.RemoveIndex(PropertyDescriptor property) { }
        void IBindingList.RemoveSort() { }
        int IBindingList.Find(PropertyDescriptor property, object key)
        {
            for (int i = 0; i < Count; i++) if (Vals.Eq(property.GetValue(this[i]), key)) return i;
            return -1;
        }
        object IList.this[int index] { get => this[index]; set => throw new NotSupportedException(); }
        bool IList.IsReadOnly => _readOnly;
        bool IList.IsFixedSize => false;
        int IList.Add(object value) => throw new NotSupportedException();
        void IList.Clear() => throw new NotSupportedException();
        bool IList.Contains(object value) => ((IList)this).IndexOf(value) >= 0;
        int IList.IndexOf(object value)
        {
            var r = (value as C1DataRow)?.View.Row;
            for (int i = 0; i < Count; i++) if (_dv[i].Row == r) return i;
            return -1;
        }
        void IList.Insert(int index, object value) => throw new NotSupportedException();
        void IList.Remove(object value) { int i = ((IList)this).IndexOf(value); if (i >= 0) _dv.Delete(i); }
        void IList.RemoveAt(int index) => _dv.Delete(index);
        void ICollection.CopyTo(Array array, int index) { for (int i = 0; i < Count; i++) array.SetValue(this[i], index + i); }
        bool ICollection.IsSynchronized => false;
        object ICollection.SyncRoot => this;
        public IEnumerator GetEnumerator() { for (int i = 0; i < Count; i++) yield return this[i]; }
        string ITypedList.GetListName(PropertyDescriptor[] listAccessors) => Key;
        PropertyDescriptorCollection ITypedList.GetItemProperties(PropertyDescriptor[] listAccessors) =>
            new PropertyDescriptorCollection(_dv.Table.Columns.Cast<DataColumn>().Select(c => (PropertyDescriptor)new Field(c)).ToArray());

        sealed class Field : PropertyDescriptor
        {
            readonly DataColumn _c;
            public Field(DataColumn c) : base(c.ColumnName, null) { _c = c; }
            public override Type ComponentType => typeof(C1DataRow);
            public override Type PropertyType => _c.DataType;
            public override bool IsReadOnly => _c.ReadOnly;
            public override bool CanResetValue(object component) => false;
            public override void ResetValue(object component) { }
            public override bool ShouldSerializeValue(object component) => false;
            public override object GetValue(object component) => ((C1DataRow)component)[_c.ColumnName];
            public override void SetValue(object component, object value) => ((C1DataRow)component)[_c.ColumnName] = value;
        }
    }
}
