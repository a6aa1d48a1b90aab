// Stand-in for the ObjectListView library (namespace BrightIdeasSoftware): its column, item,
// event-argument, comparer, decoration, style and tool-tip classes, with only the members the
// logger calls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace BrightIdeasSoftware
{
    public delegate object AspectGetterDelegate(object rowObject);
    public delegate string AspectToStringConverterDelegate(object value);
    public delegate object ImageGetterDelegate(object rowObject);

    /// <summary>A column that reads its cell from the row's model object.</summary>
    public class OLVColumn : ColumnHeader
    {
        public OLVColumn() { IsVisible = true; IsEditable = true; Sortable = true; Hideable = true; }

        public string AspectName { get; set; }
        public AspectGetterDelegate AspectGetter { get; set; }
        public string AspectToStringFormat { get; set; }
        public AspectToStringConverterDelegate AspectToStringConverter { get; set; }
        public ImageGetterDelegate ImageGetter { get; set; }
        public bool IsVisible { get; set; }
        public bool IsEditable { get; set; }
        public bool Sortable { get; set; }
        public bool Hideable { get; set; }
        public bool CheckBoxes { get; set; }
        public bool FillsFreeSpace { get; set; }
        public string ToolTipText { get; set; }
        public HorizontalAlignment? HeaderTextAlign { get; set; }
        public Rectangle? CellPadding { get; set; }

        /// <summary>AspectGetter when set, else the property, field or method named by AspectName (dots walk a path).</summary>
        public object GetValue(object rowObject)
        {
            if (AspectGetter != null) return AspectGetter(rowObject);
            if (rowObject == null || string.IsNullOrEmpty(AspectName)) return null;
            object value = rowObject;
            foreach (string part in AspectName.Split('.'))
            {
                if (value == null) return null;
                value = Munger.Get(value, part);
            }
            return value;
        }

        public string GetStringValue(object rowObject) { return ValueToString(GetValue(rowObject)); }

        public string ValueToString(object value)
        {
            if (AspectToStringConverter != null) return AspectToStringConverter(value);
            if (value == null) return "";
            return string.IsNullOrEmpty(AspectToStringFormat) ? Convert.ToString(value) : string.Format(AspectToStringFormat, value);
        }

        /// <summary>Writes an edited value back to the model, converted to the member's type.</summary>
        public void PutValue(object rowObject, object newValue)
        {
            if (rowObject == null || string.IsNullOrEmpty(AspectName)) return;
            int dot = AspectName.LastIndexOf('.');
            object target = rowObject;
            if (dot > 0)
                foreach (string part in AspectName.Substring(0, dot).Split('.'))
                    if ((target = Munger.Get(target, part)) == null) return;
            Munger.Put(target, AspectName.Substring(dot + 1), newValue);
        }
    }

    /// <summary>Reads and writes model members by name, as the columns' AspectName gives them.</summary>
    static class Munger
    {
        const BindingFlags Flags = BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static | BindingFlags.FlattenHierarchy;
        static readonly Dictionary<Tuple<Type, string>, MemberInfo> cache = new Dictionary<Tuple<Type, string>, MemberInfo>();

        static MemberInfo Find(Type type, string name)
        {
            var key = Tuple.Create(type, name);
            MemberInfo m;
            lock (cache)
            {
                if (cache.TryGetValue(key, out m)) return m;
                foreach (var flags in new[] { Flags, Flags | BindingFlags.IgnoreCase })
                {
                    m = type.GetProperty(name, flags, null, null, Type.EmptyTypes, null)
                        ?? (MemberInfo)type.GetField(name, flags)
                        ?? type.GetMethod(name, flags, null, Type.EmptyTypes, null);
                    if (m != null) break;
                }
                cache[key] = m;
            }
            return m;
        }

        public static object Get(object target, string name)
        {
            var m = Find(target.GetType(), name);
            if (m is PropertyInfo) return ((PropertyInfo)m).GetValue(target, null);
            if (m is FieldInfo) return ((FieldInfo)m).GetValue(target);
            if (m is MethodInfo) return ((MethodInfo)m).Invoke(target, null);
            return null;
        }

        public static void Put(object target, string name, object value)
        {
            var m = Find(target.GetType(), name);
            var p = m as PropertyInfo;
            var f = m as FieldInfo;
            Type type = p != null && p.CanWrite ? p.PropertyType : f?.FieldType;
            if (type == null) return;
            var underlying = Nullable.GetUnderlyingType(type) ?? type;
            object converted = value == null || underlying.IsInstanceOfType(value) ? value : Convert.ChangeType(value, underlying);
            if (p != null) p.SetValue(target, converted, null); else f.SetValue(target, converted);
        }
    }

    /// <summary>A row that remembers the model object it shows.</summary>
    public class OLVListItem : ListViewItem
    {
        public OLVListItem(object rowObject) { RowObject = rowObject; }
        public object RowObject { get; set; }
        public IDecoration Decoration { get; set; }
        public OLVListSubItem GetSubItem(int index) { return index >= 0 && index < SubItems.Count ? SubItems[index] as OLVListSubItem : null; }
    }

    public class OLVListSubItem : ListViewItem.ListViewSubItem
    {
        public object ModelValue { get; set; }
        public object ImageSelector { get; set; }
        public IDecoration Decoration { get; set; }
    }

    public class OlvListViewHitTestInfo
    {
        public OLVListItem Item { get; set; }
        public OLVListSubItem SubItem { get; set; }
        public OLVColumn Column { get; set; }
        public int ColumnIndex { get; set; }
        public int RowIndex { get; set; }
        public object RowObject { get { return Item?.RowObject; } }
    }

    // ---- event arguments
    public class FormatRowEventArgs : EventArgs
    {
        public ObjectListView ListView { get; set; }
        public OLVListItem Item { get; set; }
        public object Model { get { return Item?.RowObject; } }
        public int RowIndex { get; set; }
        public int DisplayIndex { get; set; }
        public bool UseCellFormatEvents { get; set; }
    }

    public class FormatCellEventArgs : FormatRowEventArgs
    {
        public int ColumnIndex { get; set; }
        public OLVColumn Column { get; set; }
        public OLVListSubItem SubItem { get; set; }
        public object CellValue { get; set; }
    }

    public class CellEventArgs : EventArgs
    {
        public ObjectListView ListView { get; set; }
        public object Model { get; set; }
        public int RowIndex { get; set; }
        public int ColumnIndex { get; set; }
        public OLVColumn Column { get; set; }
        public Point Location { get; set; }
        public OLVListItem Item { get; set; }
        public OLVListSubItem SubItem { get; set; }
        public OlvListViewHitTestInfo HitTest { get; set; }
        public bool Handled { get; set; }
    }

    public class CellOverEventArgs : CellEventArgs { }

    public class ToolTipShowingEventArgs : CellEventArgs
    {
        public string Text { get; set; }
        public bool IsBalloon { get; set; }
        public Font Font { get; set; }
    }

    public class CellEditEventArgs : EventArgs
    {
        public CellEditEventArgs(OLVColumn column, Control control, Rectangle cellBounds, OLVListItem item, int subItemIndex)
        {
            Column = column; Control = control; CellBounds = cellBounds; ListViewItem = item; SubItemIndex = subItemIndex;
        }
        public bool Cancel { get; set; }
        public OLVColumn Column { get; private set; }
        public Control Control { get; set; }
        public Rectangle CellBounds { get; private set; }
        public OLVListItem ListViewItem { get; private set; }
        public int SubItemIndex { get; private set; }
        public object RowObject { get { return ListViewItem?.RowObject; } }
        public object Value { get; set; }
    }

    public class BeforeSortingEventArgs : CancelEventArgs
    {
        public BeforeSortingEventArgs(OLVColumn column, SortOrder order) { ColumnToSort = column; SortOrder = order; }
        public OLVColumn ColumnToSort { get; set; }
        public SortOrder SortOrder { get; set; }
        public bool Handled { get; set; }
    }

    /// <summary>Orders rows by a column's values, then by a second column's.</summary>
    public class ColumnComparer : IComparer, IComparer<OLVListItem>
    {
        readonly OLVColumn column, secondColumn;
        readonly SortOrder order, secondOrder;

        public ColumnComparer(OLVColumn column, SortOrder order) { this.column = column; this.order = order; }

        public ColumnComparer(OLVColumn column, SortOrder order, OLVColumn secondColumn, SortOrder secondOrder) : this(column, order)
        {
            if (secondColumn != column) { this.secondColumn = secondColumn; this.secondOrder = secondOrder; }
        }

        public int Compare(object x, object y) { return Compare(x as OLVListItem, y as OLVListItem); }

        public int Compare(OLVListItem x, OLVListItem y)
        {
            int result = CompareValues(column.GetValue(x?.RowObject), column.GetValue(y?.RowObject));
            if (order == SortOrder.Descending) result = -result;
            if (result == 0 && secondColumn != null)
            {
                result = CompareValues(secondColumn.GetValue(x?.RowObject), secondColumn.GetValue(y?.RowObject));
                if (secondOrder == SortOrder.Descending) result = -result;
            }
            return result;
        }

        static int CompareValues(object a, object b)
        {
            if (a == null || b == null) return a == null ? (b == null ? 0 : -1) : 1;
            var sa = a as string;
            if (sa != null) return string.Compare(sa, b as string ?? b.ToString(), StringComparison.CurrentCultureIgnoreCase);
            var ca = a as IComparable;
            if (ca != null && a.GetType() == b.GetType()) return ca.CompareTo(b);
            return string.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCultureIgnoreCase);
        }
    }

    // ---- look-only settings, kept for the callers
    public interface IDecoration { }

    public class ImageDecoration : IDecoration
    {
        public ImageDecoration(Image image) { Image = image; }
        public Image Image { get; set; }
    }

    public class CellBorderDecoration : IDecoration
    {
        public Pen BorderPen { get; set; }
        public Brush FillBrush { get; set; }
        public Size BoundsPadding { get; set; }
        public float CornerRounding { get; set; }
    }

    public class RowBorderDecoration : CellBorderDecoration { }

    public class TextOverlay : IDecoration
    {
        public string Text { get; set; }
        public Font Font { get; set; }
    }

    public class HeaderStateStyle
    {
        public Color BackColor { get; set; }
        public Color ForeColor { get; set; }
        public Font Font { get; set; }
    }

    public class HeaderFormatStyle
    {
        public HeaderStateStyle Normal { get; set; }
        public HeaderStateStyle Pressed { get; set; }
        public HeaderStateStyle Hot { get; set; }
    }

    /// <summary>The list's tool-tip window; PopToolTip hides what it shows.</summary>
    public class ToolTipControl : ToolTip
    {
        public ToolTipControl() { }
        public ToolTipControl(IContainer container) : base(container) { }
        public void PopToolTip(IWin32Window window) { Hide(window); }
    }
}
