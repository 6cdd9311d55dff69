using System;
using System.Windows.Forms;
using System.Collections;

namespace UploadWinClient
{
	// Implements the manual sorting of items by columns.
	public class ListViewColumnSorter : IComparer
	{
		// Specifies the column to be sorted
		private int ColumnToSort;
		// Specifies the order in which to sort (i.e. 'Ascending').
		private SortOrder OrderOfSort;
		// Case insensitive comparer object
		private CaseInsensitiveComparer ObjectCompare;
		
		// Class constructor.  Initializes various elements
		public ListViewColumnSorter()
		{
			// Initialize the column to '0'
			ColumnToSort = 0;
			
			// Initialize the sort order to 'none'
			OrderOfSort = System.Windows.Forms.SortOrder.None;

			// Initialize the
			// CaseInsensitiveComparer object
			ObjectCompare = new CaseInsensitiveComparer();
		}
		
		// This method is inherited from the IComparer interface.
		// It compares the two objects passed using a case
		// insensitive comparison.
		//
		// x - First object to be compared
		// y - Second object to be compared
		//
		// The result of the comparison. "0" if equal,
		// negative if 'x' is less than 'y' and positive
		// if 'x' is greater than 'y'.
		public int Compare(object x, Object y)
		{
			int compareResult;
			ListViewItem listviewX, listviewY;

			// Cast the objects to be compared to "ListViewItem" objects
			listviewX = (ListViewItem) x;
			listviewY = (ListViewItem) y;

			// Compare the two items
			compareResult = ObjectCompare.Compare(listviewX.SubItems[ColumnToSort].Text, listviewY.SubItems[ColumnToSort].Text);

			// Calculate correct return value based on object comparison
			if (OrderOfSort == SortOrder.Ascending) {
				// Ascending sort is selected, return typical result of compare operation
				return compareResult;
			} else if (OrderOfSort == SortOrder.Descending) {
				// Descending sort is selected, return negative result of compare operation
				return (-compareResult);
			} else {
				// Return '0' to indicate that they are equal
				return 0;
			}
		}

		/// <summary>
		/// This must be a valid subitem index for every item, or Compare throws.
		/// </summary>
		public Int32 SortColumn
		{
			get
			{
				return ColumnToSort;
			}
			set
			{
				ColumnToSort = value;
			}
		}

		/// <summary>
		/// With None, Compare reports all items as equal, so the list order is left unchanged.
		/// </summary>
		public SortOrder Order
		{
			get
			{
				return OrderOfSort;
			}
			set
			{
				OrderOfSort = value;
			}
		}
	}
}
