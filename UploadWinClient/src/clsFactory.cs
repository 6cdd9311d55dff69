/*
 * Fills DevComponents list views from a DataTable and saves and restores their column widths as
 * small XML files. FILL_LISTVIEW_FROM_DataSet rebuilds the columns and items, then calls
 * LoadLstColWidth so stored widths apply to the new columns. SaveLstColWidth writes the file that
 * load later reads back by column position. Errors while saving or loading widths are swallowed,
 * so a missing or bad file leaves the current widths in place.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;
using System.IO;
using DevComponents.DotNetBar.Controls;

using System.Data;

namespace UploadWinClient
{
	public class clsFactory
	{
		
		private delegate void FILL_LISTVIEW_FROM_DataSetDelegate(System.Data.DataSet ds, int TableIndex, int StartColIndex, DevComponents.DotNetBar.Controls.ListViewEx lst, string ColumnTag, string ColumnImageIndex, string ColumnChkBoxIndex, bool InitColumns, string FormName, int DefaultImageIndex);
		
		public void SaveLstColWidth(System.Windows.Forms.ListView lst, string FormName)
		{
			try {
				string _XMLStr;
				// Builds one List/Column element per column in display order. For example, widths
				// 120 and 80 give
				// <xform><List><Column>120</Column></List><List><Column>80</Column></List></xform>.
				_XMLStr = "<xform>";
				foreach (ColumnHeader ch in lst.Columns) {
					_XMLStr = _XMLStr + "<List>";
					_XMLStr = _XMLStr + "<Column>" + ch.Width.ToString() + "</Column>";
					_XMLStr = _XMLStr + "</List>";
				}
				_XMLStr = _XMLStr + "</xform>";
				
				XmlDocument _XML_Doc = new XmlDocument();
				_XML_Doc.LoadXml(_XMLStr);
				
				string _xmlFileName;
				_xmlFileName = "xml";
				
				if (!Directory.Exists(_xmlFileName)) {
					Directory.CreateDirectory(_xmlFileName);
				}
				
				// The path is relative to the current working directory, so form "frmMain" with
				// list "lstDocs" gives xml\frmMain_lstDocs.xml.
				_xmlFileName = Path.Combine(_xmlFileName, FormName + "_" + lst.Name + ".xml");
				_XML_Doc.Save(_xmlFileName);
			} catch (Exception) {
			}
		}
		
		public void LoadLstColWidth(System.Windows.Forms.ListView lst, string FormName)
		{
			try {
				XmlDocument _xmlDoc;
				_xmlDoc = new XmlDocument();
				
				string _xmlFileName;
				_xmlFileName = "xml";
				
				if (!Directory.Exists(_xmlFileName)) {
					Directory.CreateDirectory(_xmlFileName);
				}
				
				_xmlFileName = Path.Combine(_xmlFileName, FormName + "_" + lst.Name + ".xml");
				_xmlDoc.Load(_xmlFileName);
				if ((_xmlDoc != null)) {
					XmlElement _root = _xmlDoc.DocumentElement;
					XmlNodeList _nodeList = _root.SelectNodes("//xform/List");
					Int32 _ColIndex = 0;
					// Widths are matched to columns by position only. If the file has more entries
					// than the list has columns, the indexer throws and the catch ends the loop,
					// keeping the widths already set.
					foreach (XmlElement _xmlNode in _nodeList) {
						String _width = _xmlNode.SelectSingleNode("Column").InnerText;
						lst.Columns[_ColIndex].Width = Convert.ToInt16(_width);
						_ColIndex++;
					}
				}
			} catch (Exception) {
			}
		}
		
		public void FILL_LISTVIEW_FROM_DataSet(System.Data.DataSet ds, int TableIndex, int StartColIndex, DevComponents.DotNetBar.Controls.ListViewEx lst, string ColumnTag, string ColumnImageIndex, string ColumnChkBoxIndex, bool InitColumns, string FormName, int DefaultImageIndex)
		{
			if (lst.InvokeRequired) {
				// Invoke runs this same method synchronously on the thread that created the list
				// view, because WinForms controls may only be changed there.
				lst.Invoke(new FILL_LISTVIEW_FROM_DataSetDelegate(FILL_LISTVIEW_FROM_DataSet), new object[] {ds, TableIndex, StartColIndex, lst, ColumnTag, ColumnImageIndex, ColumnChkBoxIndex, InitColumns, FormName, DefaultImageIndex});
			} else {
				lst.BeginUpdate();
				lst.Items.Clear();
				
				if (ds != null) {
					DataTable dt = ds.Tables[TableIndex];
					if (InitColumns) {
						lst.Columns.Clear();
					for (Int32 i = StartColIndex; i < dt.Columns.Count; i++) {
							lst.Columns.Add(dt.Columns[i].Caption);
						}

						// Called after the columns are created, because stored widths are applied
						// by column index.
						LoadLstColWidth(lst, FormName);
					}
					
					for (Int32 i = 0; i < dt.Rows.Count; i++) {
						DataRow dr = dt.Rows[i];
						
						// Reading fields of a deleted row throws, so such rows are skipped.
						if (dr.RowState != DataRowState.Deleted) {
							// Column StartColIndex becomes the item text and each later column
							// becomes a subitem, matching the headers built above.
							ListViewItem lstItem = new ListViewItem(dr[StartColIndex].ToString());
							
							for (Int32 j = StartColIndex + 1; j < dr.ItemArray.Length; j++) {
								lstItem.SubItems.Add(dr[j].ToString());
							}
							
							if (ColumnImageIndex != "") {
								lstItem.ImageIndex = Convert.ToInt16(dr[ColumnImageIndex].ToString());
							}
							// A non-zero DefaultImageIndex overrides the per-row image column,
							// while zero keeps the row's own value.
							if (DefaultImageIndex != 0) {
								lstItem.ImageIndex = DefaultImageIndex;
							}
							
							if (ColumnChkBoxIndex != "") {
								// A value of 0 unchecks the item and any other integer checks it.
								if (Convert.ToInt16(dr[ColumnChkBoxIndex].ToString()) == 0) {
									lstItem.Checked = false;									
								} else {
									lstItem.Checked = true;									
								}
							}
							
							if (ColumnTag != "") {
								lstItem.Tag = dr[ColumnTag].ToString();
							}
							lst.Items.Add(lstItem);
						}
					}
				}
				
				lst.EndUpdate();
			}
		}
		
		public string XML_EscapeCharacters(string strValue)
		{
			// The ampersand is replaced first so the entities added later are not escaped twice;
			// otherwise "<" would end up as "&amp;lt;".
			strValue = strValue.Replace("&", "&amp;");
			strValue = strValue.Replace("'", "&apos;");
			strValue = strValue.Replace("<", "&lt;");
			strValue = strValue.Replace(">", "&gt;");
			return strValue;
		}		
	}
	
}
