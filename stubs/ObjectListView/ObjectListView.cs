// Stand-in for the ObjectListView library (namespace BrightIdeasSoftware), which NuGet does not
// serve: a ListView that shows model objects through its columns' AspectName / AspectGetter,
// sorts by column, selects by model and raises FormatRow, FormatCell, CellToolTipShowing,
// CellEditStarting, CellOver and BeforeSorting. Only the members the logger calls are here;
// look-only settings (header styles, decorations, hot-item and translucency flags) are stored.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace BrightIdeasSoftware
{
    public delegate void SortDelegate(OLVColumn column, SortOrder sortOrder);
    public delegate Control EditorCreatorDelegate(object model, OLVColumn column, object value);

    public class ObjectListView : ListView, ISupportInitialize
    {
        public enum CellEditActivateMode { None, SingleClick, DoubleClick, F2Only }
        public enum ColumnSelectBehaviour { None, InlineMenu, Submenu, ModelDialog }

        static readonly EditorRegistry editorRegistry = new EditorRegistry();
        public static EditorRegistry EditorRegistry { get { return editorRegistry; } }

        List<object> models = new List<object>();
        readonly List<OLVColumn> allColumns = new List<OLVColumn>();
        readonly ToolTip cellTip = new ToolTip();
        readonly Timer tipTimer = new Timer { Interval = 600 };
        readonly Label emptyLabel = new Label { AutoSize = false, TextAlign = ContentAlignment.MiddleCenter, Visible = false };
        OLVColumn sortColumn;
        SortOrder sortOrder = SortOrder.None;
        int overRow = -1, overColumn = -1;
        Point overPoint;
        Control editor;
        OLVListItem editItem;
        OLVColumn editColumn;
        string emptyListMsg = "";

        public ObjectListView()
        {
            View = View.Details;
            FullRowSelect = true;
            AlternateRowBackColor = Color.Empty;
            tipTimer.Tick += delegate { tipTimer.Stop(); ShowCellTip(); };
            emptyLabel.MouseDown += (s, e) => OnMouseDown(e);
            Controls.Add(emptyLabel);
            // Mono draws its own scroll bars; their Scroll is passed on as the list's Scroll.
            var bar = typeof(ListView).GetField("v_scroll", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(this) as ScrollBar;
            if (bar != null) bar.Scroll += (s, e) => OnScroll(e);
        }

        // ---- settings that only change the look
        public Color AlternateRowBackColor { get; set; }
        public bool UseAlternatingBackColors { get; set; }
        public bool CellEditTabChangesRows { get; set; }
        public Font EmptyListMsgFont { get { return emptyLabel.Font; } set { emptyLabel.Font = value; } }
        public bool HasCollapsibleGroups { get; set; }
        public HeaderFormatStyle HeaderFormatStyle { get; set; }
        public bool HeaderUsesThemes { get; set; }
        public Color HighlightBackgroundColor { get; set; }
        public bool SelectColumnsOnRightClick { get; set; }
        public ColumnSelectBehaviour SelectColumnsOnRightClickBehaviour { get; set; }
        public IDecoration SelectedRowDecoration { get; set; }
        public bool ShowImagesOnSubItems { get; set; }
        public bool ShowSortIndicators { get; set; }
        public bool SortGroupItemsByPrimaryColumn { get; set; }
        public bool TintSortColumn { get; set; }
        public Color UnfocusedHighlightBackgroundColor { get; set; }
        public Color UnfocusedHighlightForegroundColor { get; set; }
        public bool UseHotItem { get; set; }
        public bool UseTranslucentHotItem { get; set; }
        public bool UseTranslucentSelection { get; set; }
        public bool UseCellFormatEvents { get; set; }
        public CellEditActivateMode CellEditActivation { get; set; }
        /// <summary>The list always holds real items; the designer's flag is only kept.</summary>
        public new bool VirtualMode { get; set; }
        /// <summary>Kept apart from ListView's, so the base never reorders rows by their text.</summary>
        public new SortOrder Sorting { get; set; }
        public new IComparer ListViewItemSorter { get; set; }
        public SortDelegate CustomSorter { get; set; }

        public string EmptyListMsg
        {
            get { return emptyListMsg; }
            set { emptyListMsg = value ?? ""; UpdateEmptyMessage(); }
        }

        // ---- events
        public event EventHandler<FormatRowEventArgs> FormatRow;
        public event EventHandler<FormatCellEventArgs> FormatCell;
        public event EventHandler<ToolTipShowingEventArgs> CellToolTipShowing;
        public event EventHandler<CellEditEventArgs> CellEditStarting;
        public event EventHandler<CellOverEventArgs> CellOver;
        public event EventHandler<BeforeSortingEventArgs> BeforeSorting;
        public event ScrollEventHandler Scroll;

        protected virtual void OnScroll(ScrollEventArgs e) { Scroll?.Invoke(this, e); }

        // ---- columns
        public List<OLVColumn> AllColumns { get { return allColumns; } }

        public List<OLVColumn> ColumnsInDisplayOrder
        {
            get { return Columns.Cast<OLVColumn>().OrderBy(c => c.DisplayIndex).ToList(); }
        }

        public OLVColumn GetColumn(int index) { return (OLVColumn)Columns[index]; }

        /// <summary>Shows the visible columns of AllColumns, in their order, and rebuilds the rows.</summary>
        public void RebuildColumns()
        {
            BeginUpdate();
            try
            {
                if (allColumns.Count > 0)
                {
                    Columns.Clear();
                    Columns.AddRange(allColumns.Where(c => c.IsVisible).ToArray<ColumnHeader>());
                }
                BuildList();
                FillFreeSpace();
            }
            finally { EndUpdate(); }
        }

        // ---- model objects
        public IList Objects { get { return Items.Cast<OLVListItem>().Select(i => i.RowObject).ToList(); } }

        public virtual void SetObjects(IEnumerable collection)
        {
            models = collection == null ? new List<object>() : collection.Cast<object>().ToList();
            BuildList();
            if (sortColumn != null) Sort(sortColumn, sortOrder);
        }

        public void AddObject(object model) { AddObjects(new[] { model }); }

        public void AddObjects(ICollection modelObjects)
        {
            if (modelObjects == null) return;
            var added = modelObjects.Cast<object>().ToList();
            models.AddRange(added);
            int first = Items.Count;
            Items.AddRange(added.Select(MakeItem).ToArray<ListViewItem>());
            for (int i = first; i < Items.Count; i++) PostProcessRow((OLVListItem)Items[i]);
            UpdateEmptyMessage();
        }

        public void ClearObjects() { SetObjects(null); }

        public void RefreshObject(object model) { RefreshObjects(new[] { model }); }

        public void RefreshObjects(IList modelObjects)
        {
            if (modelObjects == null) return;
            foreach (object model in modelObjects)
            {
                int i = IndexOf(model);
                if (i < 0) continue;
                RefreshItem((OLVListItem)Items[i]);
            }
        }

        public void RefreshItem(OLVListItem item)
        {
            if (item == null || item.ListView != this) return;
            FillInValues(item);
            PostProcessRow(item);
        }

        public int IndexOf(object model)
        {
            for (int i = 0; i < Items.Count; i++)
                if (Equals(((OLVListItem)Items[i]).RowObject, model)) return i;
            return -1;
        }

        public int GetItemCount() { return Items.Count; }
        public OLVListItem GetItem(int index) { return (OLVListItem)Items[index]; }
        public object GetModelObject(int index) { return index >= 0 && index < Items.Count ? GetItem(index).RowObject : null; }

        void BuildList()
        {
            var selected = SelectedObjects;
            BeginUpdate();
            try
            {
                Items.Clear();
                Items.AddRange(models.Select(MakeItem).ToArray<ListViewItem>());
                foreach (OLVListItem item in Items) PostProcessRow(item);
                SelectedObjects = selected;
            }
            finally { EndUpdate(); }
            UpdateEmptyMessage();
        }

        OLVListItem MakeItem(object model)
        {
            var item = new OLVListItem(model);
            FillInValues(item);
            return item;
        }

        void FillInValues(OLVListItem item)
        {
            item.SubItems.Clear();
            for (int c = 0; c < Columns.Count; c++)
            {
                var column = (OLVColumn)Columns[c];
                var sub = new OLVListSubItem { ModelValue = column.GetValue(item.RowObject) };
                sub.Text = column.ValueToString(sub.ModelValue);
                sub.ImageSelector = column.ImageGetter?.Invoke(item.RowObject);
                if (c == 0) item.SubItems[0] = sub; else item.SubItems.Add(sub);
            }
        }

        /// <summary>Row colours, then FormatRow, then (when cell events are on) FormatCell per cell.</summary>
        void PostProcessRow(OLVListItem item)
        {
            int row = item.Index;
            item.ForeColor = ForeColor;
            item.BackColor = UseAlternatingBackColors && row % 2 == 1 && !AlternateRowBackColor.IsEmpty ? AlternateRowBackColor : BackColor;
            var args = new FormatRowEventArgs { ListView = this, Item = item, RowIndex = row, DisplayIndex = row, UseCellFormatEvents = UseCellFormatEvents };
            FormatRow?.Invoke(this, args);
            item.UseItemStyleForSubItems = !args.UseCellFormatEvents;
            if (!args.UseCellFormatEvents) return;
            for (int c = 0; c < Columns.Count && c < item.SubItems.Count; c++)
            {
                var sub = item.GetSubItem(c);
                sub.BackColor = item.BackColor;
                sub.ForeColor = item.ForeColor;
                FormatCell?.Invoke(this, new FormatCellEventArgs
                {
                    ListView = this, Item = item, RowIndex = row, DisplayIndex = row,
                    ColumnIndex = c, Column = GetColumn(c), SubItem = sub, CellValue = sub.ModelValue
                });
            }
        }

        void UpdateEmptyMessage()
        {
            emptyLabel.Text = emptyListMsg;
            bool show = Items.Count == 0 && emptyListMsg.Length > 0;
            emptyLabel.Visible = show;
            if (!show) return;
            int top = Columns.Count > 0 && HeaderStyle != ColumnHeaderStyle.None ? Font.Height + 8 : 0;
            emptyLabel.SetBounds(0, top, ClientSize.Width, Math.Max(ClientSize.Height - top, 0));
            emptyLabel.BackColor = BackColor;
            emptyLabel.ForeColor = ForeColor;
        }

        // ---- selection
        public object SelectedObject
        {
            get { return SelectedIndices.Count > 0 ? GetModelObject(SelectedIndices[0]) : null; }
            set { SelectedObjects = value == null ? null : new ArrayList { value }; }
        }

        public IList SelectedObjects
        {
            get { return SelectedIndices.Cast<int>().Select(GetModelObject).ToList(); }
            set
            {
                var wanted = value == null ? new List<object>() : value.Cast<object>().ToList();
                foreach (OLVListItem item in Items) item.Selected = wanted.Any(m => Equals(m, item.RowObject));
            }
        }

        public int SelectedIndex
        {
            get { return SelectedIndices.Count == 1 ? SelectedIndices[0] : -1; }
            set
            {
                foreach (ListViewItem item in Items) item.Selected = item.Index == value;
                if (value >= 0 && value < Items.Count) Items[value].Focused = true;
            }
        }

        public void SelectAll() { foreach (ListViewItem item in Items) item.Selected = true; }

        public int TopItemIndex
        {
            get { return TopItem == null ? -1 : TopItem.Index; }
            set
            {
                if (value < 0 || value >= Items.Count) return;
                try { TopItem = Items[value]; }
                catch (NotSupportedException) { EnsureVisible(value); }
                catch (NotImplementedException) { EnsureVisible(value); }
                OnScroll(new ScrollEventArgs(ScrollEventType.ThumbPosition, value));
            }
        }

        // ---- sorting
        public new void Sort()
        {
            if (sortColumn != null) Sort(sortColumn, sortOrder);
            else if (Columns.Count > 0) Sort(GetColumn(0), Sorting == SortOrder.None ? SortOrder.Ascending : Sorting);
        }

        public void Sort(OLVColumn column) { Sort(column, column == sortColumn && sortOrder == SortOrder.Ascending ? SortOrder.Descending : SortOrder.Ascending); }

        public void Sort(OLVColumn column, SortOrder order)
        {
            if (column == null || order == SortOrder.None) return;
            var args = new BeforeSortingEventArgs(column, order);
            BeforeSorting?.Invoke(this, args);
            if (args.Cancel) return;
            sortColumn = args.ColumnToSort ?? column;
            sortOrder = args.SortOrder;
            if (CustomSorter != null) CustomSorter(sortColumn, sortOrder);
            else ListViewItemSorter = new ColumnComparer(sortColumn, sortOrder);
            if (ListViewItemSorter == null) return;
            var selected = SelectedObjects;
            var items = Items.Cast<OLVListItem>().OrderBy(i => i, new ItemComparer(ListViewItemSorter)).ToList();
            BeginUpdate();
            try
            {
                Items.Clear();
                Items.AddRange(items.ToArray<ListViewItem>());
                models = items.Select(i => i.RowObject).ToList();
                foreach (OLVListItem item in Items) PostProcessRow(item);
                SelectedObjects = selected;
            }
            finally { EndUpdate(); }
        }

        sealed class ItemComparer : IComparer<OLVListItem>
        {
            readonly IComparer inner;
            public ItemComparer(IComparer inner) { this.inner = inner; }
            public int Compare(OLVListItem x, OLVListItem y) { return inner.Compare(x, y); }
        }

        protected override void OnColumnClick(ColumnClickEventArgs e)
        {
            base.OnColumnClick(e);
            var column = GetColumn(e.Column);
            if (column.Sortable) Sort(column);
        }

        // ---- mouse: CellOver, tool tips and cell editing
        OLVListItem HitCell(Point p, out int column)
        {
            column = -1;
            var hit = HitTest(p);
            var item = hit.Item as OLVListItem;
            if (item != null && hit.SubItem != null) column = item.SubItems.IndexOf(hit.SubItem);
            return item;
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            int column;
            var item = HitCell(e.Location, out column);
            int row = item == null ? -1 : item.Index;
            if (row == overRow && column == overColumn) return;
            overRow = row; overColumn = column; overPoint = e.Location;
            cellTip.Hide(this);
            tipTimer.Stop();
            CellOver?.Invoke(this, MakeCellArgs(new CellOverEventArgs(), item, column, e.Location));
            if (item != null) tipTimer.Start();
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            tipTimer.Stop();
            overRow = overColumn = -1;
        }

        void ShowCellTip()
        {
            if (overRow < 0 || overRow >= Items.Count) return;
            var args = MakeCellArgs(new ToolTipShowingEventArgs(), GetItem(overRow), overColumn, overPoint);
            if (overColumn >= 0) args.Text = GetColumn(overColumn).ToolTipText;
            CellToolTipShowing?.Invoke(this, args);
            if (string.IsNullOrEmpty(args.Text)) return;
            cellTip.IsBalloon = args.IsBalloon;
            cellTip.Show(args.Text, this, overPoint.X, overPoint.Y + 20, 5000);
        }

        T MakeCellArgs<T>(T args, OLVListItem item, int column, Point location) where T : CellEventArgs
        {
            args.ListView = this;
            args.Item = item;
            args.Model = item?.RowObject;
            args.RowIndex = item == null ? -1 : item.Index;
            args.ColumnIndex = column;
            args.Column = column >= 0 && column < Columns.Count ? GetColumn(column) : null;
            args.SubItem = item != null && column >= 0 && column < item.SubItems.Count ? item.GetSubItem(column) : null;
            args.Location = location;
            args.HitTest = new OlvListViewHitTestInfo { Item = item, SubItem = args.SubItem, Column = args.Column, ColumnIndex = column, RowIndex = args.RowIndex };
            return args;
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (e.Button == MouseButtons.Left && CellEditActivation == CellEditActivateMode.SingleClick) StartCellEdit(e.Location);
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            if (e.Button == MouseButtons.Left && CellEditActivation == CellEditActivateMode.DoubleClick) StartCellEdit(e.Location);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.KeyCode == Keys.F2 && CellEditActivation != CellEditActivateMode.None && SelectedIndices.Count == 1 && Columns.Count > 0)
                StartCellEdit(GetItem(SelectedIndices[0]), 0);
        }

        void StartCellEdit(Point p)
        {
            int column;
            var item = HitCell(p, out column);
            if (item != null && column >= 0) StartCellEdit(item, column);
        }

        void StartCellEdit(OLVListItem item, int columnIndex)
        {
            CancelCellEdit();
            var column = GetColumn(columnIndex);
            if (!column.IsEditable || string.IsNullOrEmpty(column.AspectName)) return;
            var sub = item.GetSubItem(columnIndex);
            object value = column.GetValue(item.RowObject);
            var control = (value == null ? null : EditorRegistry.GetEditor(item.RowObject, column, value)) ?? new TextBox();
            if (control is TextBox) control.Text = column.ValueToString(value);
            else SetEditorValue(control, value);
            var args = new CellEditEventArgs(column, control, sub.Bounds, item, columnIndex) { Value = value };
            CellEditStarting?.Invoke(this, args);
            if (args.Cancel) { control.Dispose(); return; }
            editor = args.Control;
            editItem = item;
            editColumn = column;
            var bounds = columnIndex == 0 ? new Rectangle(item.Bounds.X, item.Bounds.Y, column.Width, item.Bounds.Height) : sub.Bounds;
            editor.Bounds = bounds;
            editor.KeyDown += (s, e) =>
            {
                if (e.KeyCode == Keys.Enter) FinishCellEdit(true);
                else if (e.KeyCode == Keys.Escape) CancelCellEdit();
            };
            editor.Leave += (s, e) => FinishCellEdit(true);
            Controls.Add(editor);
            editor.Focus();
        }

        public void CancelCellEdit() { FinishCellEdit(false); }

        void FinishCellEdit(bool commit)
        {
            var control = editor;
            if (control == null) return;
            editor = null;
            if (commit)
            {
                var p = control.GetType().GetProperty("Value");
                // A value that does not convert to the member's type leaves the model as it was.
                try { editColumn.PutValue(editItem.RowObject, p != null && !(control is TextBox) ? p.GetValue(control, null) : control.Text); }
                catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException) { }
                RefreshObject(editItem.RowObject);
            }
            Controls.Remove(control);
            control.Dispose();
            Focus();
        }

        static void SetEditorValue(Control control, object value)
        {
            var p = control.GetType().GetProperty("Value");
            try { if (p != null && p.CanWrite) p.SetValue(control, Convert.ChangeType(value, p.PropertyType), null); else control.Text = Convert.ToString(value); }
            catch (Exception ex) when (ex is InvalidCastException || ex is FormatException || ex is ArgumentException) { }
        }

        // ---- layout
        // Mono keeps a window made before its parent's (a Handle read while the form is still being
        // built) under its hidden foster window; a hidden list isn't moved under its parent when that
        // is made, so it is made again there when it is shown.
        bool madeWithoutParent;

        protected override void OnHandleCreated(EventArgs e)
        {
            madeWithoutParent = Parent == null || !Parent.IsHandleCreated;
            base.OnHandleCreated(e);
        }

        protected override void OnVisibleChanged(EventArgs e)
        {
            if (Visible && madeWithoutParent && IsHandleCreated && Parent != null && Parent.IsHandleCreated) RecreateHandle();
            base.OnVisibleChanged(e);
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            FillFreeSpace();
            UpdateEmptyMessage();
        }

        void FillFreeSpace()
        {
            var fill = Columns.Cast<OLVColumn>().FirstOrDefault(c => c.FillsFreeSpace);
            if (fill == null) return;
            int others = Columns.Cast<ColumnHeader>().Where(c => c != fill).Sum(c => c.Width);
            fill.Width = Math.Max(ClientSize.Width - others, 20);
        }

        public void BeginInit() { }
        public void EndInit() { }

        protected override void Dispose(bool disposing)
        {
            if (disposing) { tipTimer.Dispose(); cellTip.Dispose(); }
            base.Dispose(disposing);
        }
    }

    /// <summary>The fast (virtual) list of the original; here the same list of real items.</summary>
    public class FastObjectListView : ObjectListView { }

    public class VirtualObjectListView : ObjectListView { }

    /// <summary>Editors made per value type when a cell edit starts.</summary>
    public class EditorRegistry
    {
        readonly Dictionary<Type, EditorCreatorDelegate> creators = new Dictionary<Type, EditorCreatorDelegate>();

        public void Register(Type type, EditorCreatorDelegate creator) { creators[type] = creator; }

        public Control GetEditor(object model, OLVColumn column, object value)
        {
            EditorCreatorDelegate creator;
            return value != null && creators.TryGetValue(value.GetType(), out creator) ? creator(model, column, value) : null;
        }
    }
}
