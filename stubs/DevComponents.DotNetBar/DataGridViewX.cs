// Stand-in for the commercial control suite's types used by this project: the data grid and its column types.
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using DevComponents.Editors;

namespace DevComponents.DotNetBar.Controls
{
    public class DataGridViewX : DataGridView
    {
        /// <summary>
        /// Mono's grid removes the selected rows on the Delete key without raising UserDeletingRow and
        /// UserDeletedRow; here they are raised around each removal, as on Windows.
        /// </summary>
        protected override bool ProcessDataGridViewKey(KeyEventArgs e)
        {
            if (e.KeyData != Keys.Delete || !AllowUserToDeleteRows)
                return base.ProcessDataGridViewKey(e);
            // Mono's SelectedRows can keep rows that are no longer in the grid: only the grid's own rows count.
            List<DataGridViewRow> selected = Rows.Cast<DataGridViewRow>().Where(r => r.Selected && !r.IsNewRow).ToList();
            foreach (DataGridViewRow row in selected)
            {
                DataGridViewRowCancelEventArgs deleting = new DataGridViewRowCancelEventArgs(row);
                OnUserDeletingRow(deleting);
                if (deleting.Cancel)
                    continue;
                Rows.Remove(row);
                OnUserDeletedRow(new DataGridViewRowEventArgs(row));
            }
            return selected.Count > 0;
        }
    }

    public class DataGridViewButtonXCell : DataGridViewButtonCell
    {
    }

    public class DataGridViewButtonXColumn : DataGridViewButtonColumn
    {
        public DataGridViewButtonXColumn()
        {
            CellTemplate = new DataGridViewButtonXCell();
        }

        public eDotNetBarStyle Style { get; set; }
    }

    public class DataGridViewComboBoxExColumn : DataGridViewComboBoxColumn
    {
        public DataGridViewComboBoxExColumn()
        {
            CellTemplate = new DataGridViewComboBoxExCell();
        }

        // The grid's own combo box editor is used whatever the style.
        public ComboBoxStyle DropDownStyle { get; set; }
    }

    /// <summary>
    /// A combo box cell bound to a DataSource: shows the DisplayMember of the ValueMember it holds
    /// and stores the ValueMember of the item picked (Mono's own cell keeps the shown text).
    /// </summary>
    public class DataGridViewComboBoxExCell : DataGridViewComboBoxCell
    {
        protected override object GetFormattedValue(object value, int rowIndex, ref DataGridViewCellStyle cellStyle, TypeConverter valueTypeConverter, TypeConverter formattedValueTypeConverter, DataGridViewDataErrorContexts context)
        {
            return Lookup(value, ValueMember, DisplayMember) ?? base.GetFormattedValue(value, rowIndex, ref cellStyle, valueTypeConverter, formattedValueTypeConverter, context);
        }

        public override object ParseFormattedValue(object formattedValue, DataGridViewCellStyle cellStyle, TypeConverter formattedValueTypeConverter, TypeConverter valueTypeConverter)
        {
            return Lookup(formattedValue, DisplayMember, ValueMember) ?? base.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter);
        }

        public override void InitializeEditingControl(int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle)
        {
            // Binding the editor would otherwise create the form's BindingContext, and Mono's grid
            // answers that by ending the edit and dropping its current cell.
            DataGridView.EditingControl.BindingContext = new BindingContext();
            base.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle);
            ComboBox editor = DataGridView.EditingControl as ComboBox;
            if (editor != null && DataSource != null)
                editor.SelectedIndex = editor.FindStringExact(System.Convert.ToString(Lookup(GetValue(rowIndex), ValueMember, DisplayMember)));
        }

        // The to-member of the DataSource item whose from-member equals key (compared as text).
        private object Lookup(object key, string from, string to)
        {
            if (key == null || DataSource == null || string.IsNullOrEmpty(from) || string.IsNullOrEmpty(to))
                return null;
            string k = System.Convert.ToString(key);
            foreach (object item in ListBindingHelper.GetList(DataSource) as IList)
            {
                PropertyDescriptorCollection props = TypeDescriptor.GetProperties(item);
                if (System.Convert.ToString(props[from].GetValue(item)) == k)
                    return props[to].GetValue(item);
            }
            return null;
        }
    }

    /// <summary>A column of read-only text.</summary>
    public class DataGridViewLabelXColumn : DataGridViewTextBoxColumn
    {
        public DataGridViewLabelXColumn()
        {
            ReadOnly = true;
        }
    }

    public class DataGridViewTextBoxDropDownColumn : DataGridViewTextBoxColumn
    {
    }

    /// <summary>A column of integers.</summary>
    public class DataGridViewIntegerInputColumn : DataGridViewTextBoxColumn
    {
        private eHorizontalAlignment inputHorizontalAlignment;

        public DataGridViewIntegerInputColumn()
        {
            CellTemplate.ValueType = typeof(int);
        }

        public eHorizontalAlignment InputHorizontalAlignment
        {
            get { return inputHorizontalAlignment; }
            set
            {
                inputHorizontalAlignment = value;
                // Right is the only alignment used.
                DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
            }
        }
    }
}
