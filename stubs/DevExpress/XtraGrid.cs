// Stand-in for DevExpress.XtraGrid: a GridControl that shows its DataSource in a DataGridView, and
// a GridView that reads and writes the bound rows by row index and field name.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;

namespace DevExpress.XtraGrid
{
    public class GridControl : UserControl, ISupportInitialize
    {
        private object dataSource;
        private BaseView mainView;

        public GridControl()
        {
            Grid = new DataGridView { Dock = DockStyle.Fill, AllowUserToAddRows = false, AllowUserToDeleteRows = false };
            // A ticked box reaches the bound row at once, not only when the cell is left.
            Grid.CurrentCellDirtyStateChanged += (s, e) => Grid.CommitEdit(DataGridViewDataErrorContexts.Commit);
            Controls.Add(Grid);
        }

        internal DataGridView Grid { get; }

        public object DataSource
        {
            get { return dataSource; }
            set
            {
                dataSource = value;
                Grid.DataSource = value;
                if (mainView is GridView) ((GridView)mainView).ApplyColumns();
            }
        }

        public BaseView MainView
        {
            get { return mainView; }
            set { mainView = value; value.GridControl = this; }
        }

        public List<BaseView> ViewCollection { get; } = new List<BaseView>();

        public GridLevelNode LevelTree { get; } = new GridLevelNode();

        /// <summary>The bound rows in their shown order.</summary>
        internal IList Rows
        {
            get { return dataSource == null ? new object[0] : ListBindingHelper.GetList(dataSource) as IList; }
        }

        internal PropertyDescriptor Field(string fieldName)
        {
            return ListBindingHelper.GetListItemProperties(dataSource).Find(fieldName, false);
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    public class GridLevelNode
    {
        public BaseView LevelTemplate { get; set; }
        public string RelationName { get; set; }
        public List<GridLevelNode> Nodes { get; } = new List<GridLevelNode>();
    }
}

namespace DevExpress.XtraGrid.Views.Base
{
    public enum ShowFilterPanelMode { Default, ShowAlways, Never }

    public class BaseView : Component, ISupportInitialize
    {
        public virtual GridControl GridControl { get; set; }
        public string Name { get; set; }

        public void BeginInit() { }
        public void EndInit() { }
    }
}

namespace DevExpress.XtraGrid.Views.Grid
{
    public class GridView : BaseView
    {
        public GridView()
        {
            Columns = new GridColumnCollection(this);
        }

        public override GridControl GridControl
        {
            get { return base.GridControl; }
            set
            {
                // The designer sets it after MainView already did; the columns are hooked once.
                if (base.GridControl == value) return;
                base.GridControl = value;
                value.Grid.DataBindingComplete += (s, e) => { if (value.MainView == this) ApplyColumns(); };
            }
        }

        public GridColumnCollection Columns { get; }
        /// <summary>
        /// OptionsView and OptionsFilter only store their settings here, so ShowFilterPanelMode and
        /// AllowFilterEditor change nothing on screen, unlike DevExpress, where they govern the
        /// filter panel and the filter editor.
        /// </summary>
        public GridOptionsView OptionsView { get; } = new GridOptionsView();
        public GridOptionsFilter OptionsFilter { get; } = new GridOptionsFilter();

        public int DataRowCount
        {
            // Every item of the bound list is counted here, while DevExpress counts only the rows
            // that pass the view's filter.
            get { return GridControl.Rows.Count; }
        }

        public object GetRowCellValue(int rowHandle, string fieldName)
        {
            // The row handle is used as an index into the bound list, so a handle outside it
            // throws here, unlike DevExpress, where GetRowCellValue gives null for an invalid
            // handle.
            return GridControl.Field(fieldName).GetValue(GridControl.Rows[rowHandle]);
        }

        public void SetRowCellValue(int rowHandle, string fieldName, object value)
        {
            object row = GridControl.Rows[rowHandle];
            GridControl.Field(fieldName).SetValue(row, value);
            if (row is IEditableObject) ((IEditableObject)row).EndEdit();
            GridControl.Grid.Invalidate();
        }

        /// <summary>The row of the current cell; the first row while none is current.</summary>
        public object GetFocusedRowCellValue(string fieldName)
        {
            DataGridViewRow current = GridControl.Grid.CurrentRow;
            int rowHandle = current == null ? 0 : current.Index;
            return rowHandle < DataRowCount ? GetRowCellValue(rowHandle, fieldName) : null;
        }

        /// <summary>Puts each column's options on the grid's column of the same field.</summary>
        internal void ApplyColumns()
        {
            DataGridViewColumnCollection grid = GridControl.Grid.Columns;
            foreach (DataGridViewColumn shown in new List<DataGridViewColumn>(grid.Cast<DataGridViewColumn>()))
            {
                GridColumn column = Columns[shown.DataPropertyName];
                shown.ReadOnly = column.OptionsColumn.ReadOnly;
                shown.Visible = column.VisibleIndex != -1;
                if (column.VisibleIndex >= 0 && shown.Index != Math.Min(column.VisibleIndex, grid.Count - 1))
                {
                    grid.Remove(shown);
                    grid.Insert(Math.Min(column.VisibleIndex, grid.Count), shown);
                }
            }
            for (int i = 0; i < grid.Count; i++) grid[i].DisplayIndex = i;
        }
    }

    public class GridOptionsView
    {
        public ShowFilterPanelMode ShowFilterPanelMode { get; set; }
    }

    public class GridOptionsFilter
    {
        public bool AllowFilterEditor { get; set; } = true;
    }
}

namespace DevExpress.XtraGrid.Columns
{
    public class GridColumn
    {
        private readonly GridView view;
        private int visibleIndex = -2;

        internal GridColumn(GridView view) { this.view = view; OptionsColumn = new OptionsColumn(view); }

        public OptionsColumn OptionsColumn { get; }

        /// <summary>-1 hides the column, 0 shows it first; -2 (not set) keeps the bound order.</summary>
        public int VisibleIndex
        {
            get { return visibleIndex; }
            set { visibleIndex = value; view.ApplyColumns(); }
        }
    }

    public class OptionsColumn
    {
        private readonly GridView view;
        private bool readOnly;

        internal OptionsColumn(GridView view) { this.view = view; }

        public bool ReadOnly
        {
            get { return readOnly; }
            set { readOnly = value; view.ApplyColumns(); }
        }
    }

    public class GridColumnCollection
    {
        private readonly GridView view;
        private readonly Dictionary<string, GridColumn> columns = new Dictionary<string, GridColumn>();

        internal GridColumnCollection(GridView view) { this.view = view; }

        public GridColumn this[string fieldName]
        {
            get
            {
                GridColumn column;
                // A field name without a column gets a new column here, kept for later lookups,
                // unlike DevExpress, where this indexer gives null.
                if (!columns.TryGetValue(fieldName, out column)) columns[fieldName] = column = new GridColumn(view);
                return column;
            }
        }
    }
}
