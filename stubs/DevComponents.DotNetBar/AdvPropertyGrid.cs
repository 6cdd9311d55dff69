// Stand-in for the commercial control suite's types used by this project: the property grid and its editor attributes.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>Limits an integer property edited in the grid to Min..Max.</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class PropertyIntegerEditorAttribute : Attribute
    {
        public PropertyIntegerEditorAttribute(int min, int max)
        {
            Min = min;
            Max = max;
        }

        public int Min { get; private set; }
        public int Max { get; private set; }
    }

    /// <summary>The comma-separated choices offered for a text property.</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class PropertyMultiChoiceEditorAttribute : Attribute
    {
        public PropertyMultiChoiceEditorAttribute(string choices)
        {
            Choices = choices.Split(',');
        }

        public string[] Choices { get; private set; }
    }

    /// <summary>
    /// Shows and edits the public properties of SelectedObject, with their Description below.
    /// A value outside its PropertyIntegerEditor range is brought to the nearest limit.
    /// </summary>
    public class AdvPropertyGrid : PropertyGrid, ISupportInitialize
    {
        public Color GridLinesColor
        {
            get { return LineColor; }
            set { LineColor = value; }
        }

        // The help pane under the grid shows the description.
        public ePropertyGridHelpType HelpType { get; set; }

        protected override void OnPropertyValueChanged(PropertyValueChangedEventArgs e)
        {
            PropertyDescriptor pd = e.ChangedItem.PropertyDescriptor;
            PropertyIntegerEditorAttribute range = pd == null ? null : (PropertyIntegerEditorAttribute)pd.Attributes[typeof(PropertyIntegerEditorAttribute)];
            if (range != null)
            {
                int v = (int)e.ChangedItem.Value;
                if (v < range.Min || v > range.Max)
                {
                    pd.SetValue(SelectedObject, Math.Min(Math.Max(v, range.Min), range.Max));
                    Refresh();
                }
            }
            base.OnPropertyValueChanged(e);
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}
