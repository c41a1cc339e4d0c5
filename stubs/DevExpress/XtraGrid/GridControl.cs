// Stands in for DevExpress.XtraGrid.GridControl, Views.Grid.GridView and Columns.GridColumn:
// a Windows Forms DataGridView showing the rows of its DataSource, through the columns of its
// MainView when it has any.
using System.Collections.Generic;
using System.Windows.Forms;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;

namespace DevExpress.XtraGrid
{
    public class GridControl : DataGridView
    {
        private GridView _mainView;

        public GridControl()
        {
            AllowUserToAddRows = false;
        }

        public GridView MainView
        {
            get { return _mainView; }
            set { _mainView = value; if (value != null) value.GridControl = this; }
        }

        protected override void OnHandleCreated(System.EventArgs e)
        {
            if (_mainView != null && _mainView.Columns.Count > 0)
            {
                object source = DataSource;
                DataSource = null;
                AutoGenerateColumns = false;
                Columns.Clear();
                foreach (GridColumn c in _mainView.Columns)
                    Columns.Add(new DataGridViewTextBoxColumn { Name = c.Name, DataPropertyName = c.FieldName, HeaderText = c.Caption ?? c.FieldName, Visible = c.Visible });
                DataSource = source;
            }
            base.OnHandleCreated(e);
        }
    }
}

namespace DevExpress.XtraGrid.Views.Grid
{
    public class GridView : System.ComponentModel.Component
    {
        public GridControl GridControl { get; set; }
        public string Name { get; set; }
        public List<GridColumn> Columns { get; } = new List<GridColumn>();
    }
}

namespace DevExpress.XtraGrid.Columns
{
    public class GridColumn : System.ComponentModel.Component
    {
        public string Name { get; set; }
        public string FieldName { get; set; }
        public string Caption { get; set; }
        public bool Visible { get; set; } = true;
    }
}
