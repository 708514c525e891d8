/*
 * Hosts an editable grid of named properties for a user control. Each row holds a property name
 * plus further text cells, and the columns are defined by a text spec such as "Name:1;Other:0",
 * where the digit marks the column as editable. Rows are loaded from, and saved back to, delimited
 * strings, or rebuilt from built-in defaults chosen by IsBoard. AddRow forces every column
 * editable and caches the original flags first, so GetDelimitedStringFromColumns can still report
 * them. Key, double-click and editor events start in-place edits, and the Select* methods move the
 * selected cell while an edit is running.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using DevComponents.AdvTree;
using cwLanguage;
namespace cwCustomControls
{

	public class ctlCustomProperties : System.Windows.Forms.UserControl
	{
		#region Custom" "Property Declarations
		/// <summary>
		/// Parallel default arrays: index i of each array describes the same column or row. The
		/// SetDefault* methods resize and fill them, and the PopulateTable*FromDefaults methods
		/// join them into delimited strings.
		/// </summary>
		public string[] defaultColumnHeaders;
		/// <summary>
		/// Holds "0" or "1" per header in defaultColumnHeaders; it becomes the digit after ':' in
		/// the column spec.
		/// </summary>
		public string[] defaultColumnHeadersEditable;
		public string[] defaultPropertyNames;
		public string[] defaultECADPropertyNames;
		public string[] defaultSWPropertyNames;
		public string[] defaultValues;
		public string[] defaultUnits;
		/// <summary>
		/// Holds one ":1" or ":0" suffix per column, captured on the first AddRow before that call
		/// makes every column editable. Once set, it is never refreshed, so later column changes
		/// are not reflected here.
		/// </summary>
		private string[] mColumnIsEditableArray;
		private TextBox mEditorTextBox;
		/// <summary>
		/// Picks the board or the other default set when the user resets the table from the context
		/// menu.
		/// </summary>
		public bool IsBoard;
		#endregion
		#region Custom" "Method Declarations
		public void ClearColumns()
		{
			// Clear columns.
			this.advTree1.Columns.Clear();
		}

		public void SizeColumns(string delimitedRatios, string delimiter)
		{
			// Each ratio is a fraction of the tree's width. With "0.2;0.3" and a width of 947,
			// column 0 becomes 189 px and column 1 becomes 284 px, because the cast truncates.
			// Each ratio needs a matching column at the same index.
			string[] ratios = delimitedRatios.Split(delimiter.ToCharArray());
			for(int i=0;i<ratios.Length; i++)
			{
				double ratio = 0;
				try
				{
					// Parsed with the current culture. If that fails, the catch block swaps '.'
					// for ',' and parses again with default styles, so "0.25" still parses where
					// ',' is the decimal mark. A value that fails both parses throws out of this
					// method.
					ratio = double.Parse(ratios[i], System.Globalization.NumberStyles.Float);
				}
				catch
				{
					//check for culture-related issues
					ratios[i] = ratios[i].Replace('.', ',');
					ratio = double.Parse(ratios[i]);
				}
				this.advTree1.Columns[i].Width.Absolute = (int)(ratio*this.advTree1.Width);
			}
		}

		/// <summary>
		/// Hides the base Enabled property so the inner tree is switched along with the control.
		/// The getter reports the tree's state, not the base state.
		/// </summary>
		public new bool Enabled
		{
			get
			{
				return this.advTree1.Enabled;
			}
			set
			{
				base.Enabled = value;
				this.advTree1.Enabled = value;
			}
		}

		public void SetDefaultColumnHeaders()
		{
			// Array.Resize on a null field creates a new array, so this works before any defaults
			// exist. It also trims or extends arrays filled by an earlier call.
			Array.Resize(ref this.defaultColumnHeaders, 5);
			Array.Resize(ref this.defaultColumnHeadersEditable, 5);
            this.defaultColumnHeaders[0] = clsLanguage.langStr(1699);
            this.defaultColumnHeaders[1] = clsLanguage.langStr(1700);
            this.defaultColumnHeaders[2] = clsLanguage.langStr(1701);
            this.defaultColumnHeaders[3] = clsLanguage.langStr(1702);
            this.defaultColumnHeaders[4] = clsLanguage.langStr(1703);

            // These digits are joined after ':' by PopulateTableColumnsFromDefaults. Columns 0 and
            // 4 come out read-only and grey, and columns 1 to 3 come out editable.
            this.defaultColumnHeadersEditable[0] = "0";
			this.defaultColumnHeadersEditable[1] = "1";
			this.defaultColumnHeadersEditable[2] = "1";
			this.defaultColumnHeadersEditable[3] = "1";
			this.defaultColumnHeadersEditable[4] = "0";
		}

		public void SetDefaultBoardPropertyNames()
		{
			// Board set: 11 rows. The display names are localized, the ECAD names are blank, and
			// values are filled only for the first six rows, with units per row.
			Array.Resize(ref this.defaultPropertyNames, 11);
			Array.Resize(ref this.defaultECADPropertyNames, 11);
			Array.Resize(ref this.defaultSWPropertyNames, 11);
			Array.Resize(ref this.defaultValues, 11);
			Array.Resize(ref this.defaultUnits, 11);

            this.defaultPropertyNames[0] = clsLanguage.langStr(1683);
            this.defaultPropertyNames[1] = clsLanguage.langStr(1684);
            this.defaultPropertyNames[2] = clsLanguage.langStr(1685);
            this.defaultPropertyNames[3] = clsLanguage.langStr(1686);
            this.defaultPropertyNames[4] = clsLanguage.langStr(1687);
            this.defaultPropertyNames[5] = clsLanguage.langStr(1688);
            this.defaultPropertyNames[6] = clsLanguage.langStr(1689);
            this.defaultPropertyNames[7] = clsLanguage.langStr(1690);
            this.defaultPropertyNames[8] = clsLanguage.langStr(1691);
            this.defaultPropertyNames[9] = clsLanguage.langStr(1692);
            this.defaultPropertyNames[10] = clsLanguage.langStr(1693);

            this.defaultECADPropertyNames[0] = "";
			this.defaultECADPropertyNames[1] = "";
			this.defaultECADPropertyNames[2] = "";
			this.defaultECADPropertyNames[3] = "";
			this.defaultECADPropertyNames[4] = "";
			this.defaultECADPropertyNames[5] = "";
			this.defaultECADPropertyNames[6] = "";
			this.defaultECADPropertyNames[7] = "";
			this.defaultECADPropertyNames[8] = "";
			this.defaultECADPropertyNames[9] = "";
			this.defaultECADPropertyNames[10] = "";

			this.defaultSWPropertyNames[0] = "SW-DielectricDensity";
			this.defaultSWPropertyNames[1] = "SW-DielectricSpecificHeat";
			this.defaultSWPropertyNames[2] = "SW-DielectricConductivity";
			this.defaultSWPropertyNames[3] = "SW-ConductorDensity";
			this.defaultSWPropertyNames[4] = "SW-ConductorSpecificHeat";
			this.defaultSWPropertyNames[5] = "SW-ConductorConductivity";
			this.defaultSWPropertyNames[6] = "SW-BoardHeight";
			this.defaultSWPropertyNames[7] = "SW-NumLayers";
			this.defaultSWPropertyNames[8] = "SW-LayerThickness[n]";
			this.defaultSWPropertyNames[9] = "SW-LayerType[n]";
			this.defaultSWPropertyNames[10] = "SW-LayerCondCover[n]";

			this.defaultValues[0] = "1200" ;
			this.defaultValues[1] =  "880";
			this.defaultValues[2] =	"0.3" ;
			this.defaultValues[3] = "8960";
			this.defaultValues[4] = "385";
			this.defaultValues[5] = "401";
			this.defaultValues[6] = "";
			this.defaultValues[7] = "";
			this.defaultValues[8] = "";
			this.defaultValues[9] = "";
			this.defaultValues[10] = "";

			this.defaultUnits[0] = "kg/m^3";
			this.defaultUnits[1] = "J/(kg*K)";
			this.defaultUnits[2] = "W/(m*K)";
			this.defaultUnits[3] = "kg/m^3";
			this.defaultUnits[4] = "J/(kg*K)";
			this.defaultUnits[5] = "W/(m*K)";
			this.defaultUnits[6] = "m";
			this.defaultUnits[7] = "";
			this.defaultUnits[8] = "m";
			this.defaultUnits[9] = "";
			this.defaultUnits[10] = "";

		}

		public void SetDefaultOtherPropertyNames()
		{
			// Non-board set: 5 rows with localized names, fixed names in the third column, no
			// default values and one unit each.
			Array.Resize(ref this.defaultPropertyNames, 5);
			Array.Resize(ref this.defaultECADPropertyNames, 5);
			Array.Resize(ref this.defaultSWPropertyNames, 5);
			Array.Resize(ref this.defaultValues, 5);
			Array.Resize(ref this.defaultUnits, 5);

            this.defaultPropertyNames[0] = clsLanguage.langStr(1694);
            this.defaultPropertyNames[1] = clsLanguage.langStr(1695);
            this.defaultPropertyNames[2] = clsLanguage.langStr(1696);
            this.defaultPropertyNames[3] = clsLanguage.langStr(1697);
            this.defaultPropertyNames[4] = clsLanguage.langStr(1698);

            this.defaultECADPropertyNames[0] = "";
			this.defaultECADPropertyNames[1] = "";
			this.defaultECADPropertyNames[2] = "";
			this.defaultECADPropertyNames[3] = "";
			this.defaultECADPropertyNames[4] = "";

			this.defaultSWPropertyNames[0] = "Density";
			this.defaultSWPropertyNames[1] = "SpecificHeat";
			this.defaultSWPropertyNames[2] = "ThermalConductivity";
			this.defaultSWPropertyNames[3] = "HeatSource";
			this.defaultSWPropertyNames[4] = "Resistivity";

			this.defaultValues[0] = "";
			this.defaultValues[1] = "";
			this.defaultValues[2] =	"";
			this.defaultValues[3] = "";
			this.defaultValues[4] = "";

			this.defaultUnits[0] = "kg/m^3";
			this.defaultUnits[1] = "J/(kg*K)";
			this.defaultUnits[2] = "W/(m*K)";
			this.defaultUnits[3] = "W";
			this.defaultUnits[4] = "Ohm*m";
		}
		#endregion
		#region Custom" "Variable Declarations
		/// <summary>
		/// Written by the KeyPress handler with the typed character.
		/// </summary>
		private string newText = "";
		/// <summary>
		/// Placeholder text for cells that AddRow pads in. Any row still holding this text in any
		/// cell is left out by GetDelimitedStringFromContents.
		/// </summary>
		private string defaultCellValue = "[...]";
		#endregion

		public ctlCustomProperties()
		{
			//
			// Required for Windows.Forms Class Composition Designer support
			//
			InitializeComponent();

			// Autosizes column 0, which the designer code has just created. The menu texts set
			// below replace the designer's fixed English captions.
			ResizeColumn();

            this.addPropertyToolStripMenuItem.Text = clsLanguage.langStr(1704);
			this.deletePropertyToolStripMenuItem.Text = clsLanguage.langStr(1705);
            this.resetToDefaultsToolStripMenuItem.Text = clsLanguage.langStr(1706);
		}
		#region Custom" "Tree Methods
		public void ClearItems()
		{
			// Clear nodes.
			this.advTree1.Nodes.Clear();
		}

		/// <summary>
		/// Only top-level nodes are removed from the tree's Nodes collection. A null or empty
		/// selection leaves the tree unchanged.
		/// </summary>
		public void DeleteSelectedItems()
		{
			// We cannot remove items from the collection we are enumerating so let's store them temporarily
			NodeCollection toDelete=new NodeCollection();
			if(this.advTree1.SelectedNodes!=null)
			{
				// Queue up items for deletion
				foreach(Node select in this.advTree1.SelectedNodes)
					toDelete.Add(select);

				if(toDelete.Count>0)
				{
					// Remove selected items
					foreach(Node select in toDelete)
						this.advTree1.Nodes.Remove(select);
				}
			}
		}

		/// <summary>
		/// Returns the highest numeric suffix among top-level nodes whose text starts with
		/// nodeName, or 0 if there are none. For "Prop", "Prop2" and "Prop5" it returns 5. A bare
		/// "Prop", or a suffix that is not a number, makes TryParse yield 0, so it never raises the
		/// result.
		/// </summary>
		private int CountNodesWithName(string nodeName)
		{
			int nodeNameCount = 0;
			int parseInt = 0;
			if (this.advTree1.Nodes.Count > 0)
			{
				foreach (DevComponents.AdvTree.Node node in this.advTree1.Nodes)
				{
					if(!string.IsNullOrEmpty(node.Text) && node.Text.StartsWith(nodeName))
					{
						int.TryParse((node.Text.Substring(nodeName.Length)), out parseInt);
						if (parseInt > nodeNameCount)
						{
							nodeNameCount = parseInt;
						}
					}
				}
			}
			return nodeNameCount;
		}

        /// <summary>
        /// With appendNode set, the new name is nodeName plus one more than the highest existing
        /// suffix. If "New3" exists, the node becomes "New4", and every occurrence of nodeName in
        /// the cell string is renamed the same way. Cells are split on ';' only, whatever delimiter
        /// the caller uses elsewhere. Missing cells up to the column count are padded with the
        /// placeholder, and editing starts on cell 0.
        /// </summary>
        public void AddRow(string nodeName, string delimitedCellVals, bool appendNode)
        {
            // Captured before the loop below fills the array, so the original editable flags are
            // cached only on the very first call.
            bool columnArrayWasNull = this.mColumnIsEditableArray == null;
            string addedPostFix = ""; 

            if(appendNode)
            {
                int nodeNameCount = CountNodesWithName(nodeName) ;
                nodeNameCount += 1;
                addedPostFix = nodeNameCount.ToString();
                if(!(string.IsNullOrEmpty(delimitedCellVals)))
                {
                    delimitedCellVals = delimitedCellVals.Replace(nodeName, nodeName + addedPostFix);
                }
            }
			// Create new node
            DevComponents.AdvTree.Node node = new DevComponents.AdvTree.Node(nodeName + addedPostFix);
            this.advTree1.Nodes.Add(node);
			if(!(string.IsNullOrEmpty(delimitedCellVals)))
			{
                string[] editedCells = delimitedCellVals.Split(new char[] { ';' });
				foreach(string cell in editedCells)
				{
					node.Cells.Add(new DevComponents.AdvTree.Cell(cell));
				}
			}

			for(int i = 0; i < this.advTree1.Columns.Count;i++)
			{
				//cache original values
				if(columnArrayWasNull)
				{
					// Grows the cache one slot per column, so its length matches the column count
					// at the time of the first call.
					Array.Resize(ref this.mColumnIsEditableArray,i+1);
					if(this.advTree1.Columns[i].Editable == true)
					{
						this.mColumnIsEditableArray[i] = ":1";
					}
					else
					{
						this.mColumnIsEditableArray[i] = ":0";
					}

				}
				//Set all cells editable
				this.advTree1.Columns[i].Editable = true;
				if(node.Cells.Count <= i)
				{
					node.Cells.Add(new DevComponents.AdvTree.Cell(this.defaultCellValue));
				}
			}

			node.BeginEdit(0);
		}

		/// <summary>
		/// An empty string falls back to a fixed five-column spec delimited by ';'. Each entry is
		/// "Text" or "Text:flag". Columns are added only when there are fewer than entries, and
		/// columns past the last entry are left unchanged.
		/// </summary>
		public void PopulateTableColumnsByDelimitedString(string columns, string delimiter)
		{
			//Op Default
			if(columns == "")
			{
				columns = ":0;ECAD Property Name:1;SolidWorks Property Name:1;Default:1;Units:0";
				delimiter = ";";
			}
			string[] splitCellText = columns.Split(delimiter.ToCharArray());
			string[] cellParams = null;
			if(splitCellText != null)
			{
				for(int i = 0; i < splitCellText.Length; i++)
				{
					cellParams = splitCellText[i].Split(new char[]{':'});
					if(this.advTree1.Columns.Count <= i)
						this.advTree1.Columns.Add(new DevComponents.AdvTree.ColumnHeader());
					this.advTree1.Columns[i].Text = cellParams[0];
					if(cellParams.Length>1)
					{
						// A "0" flag only greys the column. It does not clear Editable, so a
						// column already marked editable stays editable. Any other flag makes the
						// column editable with a window-colored background.
						if(cellParams[1] == "0")
						{			
							this.advTree1.Columns[i].CellsBackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control);
						}
						else
						{
							this.advTree1.Columns[i].Editable = true;
							this.advTree1.Columns[i].CellsBackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Window);
						}

					}
				}
			}

		}

		/// <summary>
		/// Out-of-range column numbers are ignored. Negative numbers are not checked.
		/// </summary>
		public void SetColumnEditable(int colNumber, bool isEditable)
		{
			if(colNumber < this.advTree1.Columns.Count)
				this.advTree1.Columns[colNumber].Editable = isEditable;
		}

        /// <summary>
        /// Produces entries in the form "Name:1" joined by the delimiter, the same format
        /// PopulateTableColumnsByDelimitedString reads. The cached flags win over the live Editable
        /// values because AddRow forces every column editable.
        /// </summary>
        public string GetDelimitedStringFromColumns(string delimiter)
		{
			string outString = "";
			int count = 0;
			if(this.advTree1.Columns.Count > 0)
			{
				foreach(DevComponents.AdvTree.ColumnHeader column in this.advTree1.Columns)
				{
					//Column text is delimited by :  [NameOfColumn]:1;
                    outString += column.Text;
					if(this.mColumnIsEditableArray != null)
					{
						outString += this.mColumnIsEditableArray[count];
						count ++;
					}
					else
					{
						if(column.Editable == true)
						{
							outString += ":1";
						}
						else
						{
							outString += ":0";
						}
					}
					outString += delimiter;
				}
				// TrimEnd removes every trailing character that appears in the delimiter, not just
				// one copy of the delimiter.
				if(outString != "")
					outString = outString.TrimEnd(delimiter.ToCharArray());
			}
			return outString;
		}

        /// <summary>
        /// Writes one line per top-level node: the cell texts joined by colDelimiter, with rows
        /// joined by rowDelimiter. Rows still holding the placeholder in any cell are dropped.
        /// Nodes without cells produce nothing, and an empty tree returns "".
        /// </summary>
        public string GetDelimitedStringFromContents(string colDelimiter, string rowDelimiter)
        {
            string outString = "";
			string outOverrideString = "";
			if(this.advTree1.Nodes.Count > 0)
            {
                foreach (DevComponents.AdvTree.Node node in this.advTree1.Nodes)
                {
                    outOverrideString = "";
                    if(node.Cells.Count > 0)
                    {
                        foreach (DevComponents.AdvTree.Cell cell in node.Cells)
                        {
                            outOverrideString += cell.Text + colDelimiter;
                        }
						if(!string.IsNullOrEmpty(outOverrideString) && !outOverrideString.Contains(this.defaultCellValue))
						{
							// Cuts exactly one character off the end, which removes the trailing
							// column delimiter when that delimiter is one character long.
							outString += outOverrideString.Substring(0, (outOverrideString.Length-1)) + rowDelimiter;
						}
                    }
                }
                if (!string.IsNullOrEmpty(outString))
                    outString = outString.TrimEnd(rowDelimiter.ToCharArray());
            }
            return outString;
        }

		public void PopulateTableColumnsFromDefaults()
		{
			string defaultHeaderDelimitedString = null;
			
			this.SetDefaultColumnHeaders();

			for(int i = 0;i<this.defaultColumnHeaders.Length; i++)
			{
				// Builds "header:digit," for each header, for example "h0:0,h1:1,...". The last
				// comma is trimmed before parsing with "," as the delimiter.
				defaultHeaderDelimitedString = defaultHeaderDelimitedString + this.defaultColumnHeaders[i] + ":"+ this.defaultColumnHeadersEditable[i] + ",";
			}
			defaultHeaderDelimitedString = defaultHeaderDelimitedString.TrimEnd(new char[]{','});
			this.PopulateTableColumnsByDelimitedString(defaultHeaderDelimitedString, ",");
		}

		public void PopulateTableContentsFromDefaults(bool boardProperties)
		{
			string defaultValueDelimitedString = "";
            string colDelimiter;
            string rowDelimiter;
            if(boardProperties)
				this.SetDefaultBoardPropertyNames();
			else
				this.SetDefaultOtherPropertyNames();

			for(int i = 0;i<this.defaultPropertyNames.Length; i++)
			{
                // Each row becomes name,ECAD name,other name,value,unit followed by '|'. For the
                // first board row that is the localized name, then
                // ",,SW-DielectricDensity,1200,kg/m^3". Empty arrays still give empty fields, so
                // every row keeps five fields.
                defaultValueDelimitedString = defaultValueDelimitedString + this.defaultPropertyNames[i] + "," + this.defaultECADPropertyNames[i] + "," + this.defaultSWPropertyNames[i] + "," + this.defaultValues[i] + "," + this.defaultUnits[i] + "|";
			}
            colDelimiter = ",";
            rowDelimiter = "|";
            defaultValueDelimitedString = defaultValueDelimitedString.TrimEnd(new char[]{'|'});
			this.PopulateTableByDelimitedString(defaultValueDelimitedString, colDelimiter, rowDelimiter);
		}

        /// <summary>
        /// Clears all rows, including the designer rows, and then adds one top-level node per row.
        /// The first field becomes the node text. Rows shorter than the column count are padded
        /// with "", and every cell is marked editable. An empty input loads six built-in rows
        /// delimited by ',' and '|'.
        /// </summary>
        public void PopulateTableByDelimitedString(string tableContents, string colDelimiter, string rowDelimiter)
        {
            string[] rowTextArray;
			string[] cellTextArray;
			DevComponents.AdvTree.Node nodeRow;
			this.advTree1.Nodes.Clear();

			//OP default in the event that tableContneds is empty
			if(tableContents == "")
			{
				tableContents = "Dielectric Material Density,ECAD-Dielectric Material Density,SW-Dielectric Material Density,1200,kg/m^3" + "|";
				tableContents += "Dielectric Material Specific Heat,ECAD-Dielectric Material Specific Heat,SW-Dielectric Material Specific Heat,880,J/(kg*k)" + "|";
				tableContents += "Dielectric Material Conductivity,ECAD-Dielectric Material Conductivity,SW-Dielectric Material Conductivity,0.3,W/(m*K)" + "|";
				tableContents += "Conductor Material Density,ECAD-Conductor Material Density,SW-Conductor Material Density,8960,kg/m^3" + "|";
				tableContents += "Conductor Material Specific Heat,ECAD-Conductor Material Specific Heat,SW-Conductor Material Specific Heat,385,J/(kg*k)" + "|";
				tableContents += "Conductor Material Conductivity,ECAD-Conductor Material Conductivity,SW-Conductor Material Conductivity,401,W/(m*K)";
				colDelimiter = ",";
				rowDelimiter = "|";
			}

			rowTextArray = tableContents.Split(rowDelimiter.ToCharArray());
			if(rowTextArray != null)
			{
				foreach(string rowText in rowTextArray)
				{
					cellTextArray = rowText.Split(colDelimiter.ToCharArray());
					nodeRow = new DevComponents.AdvTree.Node(cellTextArray[0]);
					this.advTree1.Nodes.Add(nodeRow);
					while(cellTextArray.Length < this.advTree1.Columns.Count)
					{
						Array.Resize(ref cellTextArray,cellTextArray.Length+1);
						cellTextArray[cellTextArray.Length-1] = "";
					}
					for(int i = 0; i < cellTextArray.Length; i++)
					{
						// If the node already has a cell at this index, its text is overwritten;
						// otherwise a new cell is appended.
						if(nodeRow.Cells.Count - 1 < i)
						{
							nodeRow.Cells.Add(new DevComponents.AdvTree.Cell(cellTextArray[i]));
						}
						else
						{
							nodeRow.Cells[i].Text = cellTextArray[i];
						}
						nodeRow.Cells[i].Editable = true;
					}
				}
			}
        }

        /// <summary>
        /// Expects column 0 to exist, so it must not run after ClearColumns until columns are added
        /// again.
        /// </summary>
        public void ResizeColumn()
		{
			this.advTree1.Columns[0].AutoSize();
		}

		public bool IsEditing()
		{
			return this.advTree1.IsCellEditing;
		}
		#endregion
		#region advTree1 Event Helpers

		/// <summary>
		/// Passes ";name;;", which the split in AddRow turns into four cells. The name inside the
		/// string is renamed along with the node text, so both carry the same numeric suffix.
		/// </summary>
		private void addPropertyToolStripMenuItem_Click(object sender, System.EventArgs e)
		{
            string newNameTxt = clsLanguage.langStr(1707);

            string cellParams = ";" + newNameTxt + ";" + ";";
            AddRow(newNameTxt, cellParams, true);
		}

		private void deletePropertyToolStripMenuItem_Click(object sender, EventArgs e) 
		{ 
			if(MessageBox.Show(clsLanguage.langStr(1708), "", MessageBoxButtons.YesNo,MessageBoxIcon.Question) == DialogResult.Yes)
			{
				DeleteSelectedItems(); 
			}
		} 

		private void resetToDefaultsToolStripMenuItem_Click(object sender, EventArgs e)
		{ 
			// Replaces every row with the defaults chosen by IsBoard after the user confirms. The
			// columns are not touched.
			if(MessageBox.Show(clsLanguage.langStr(1709), "", MessageBoxButtons.YesNo,MessageBoxIcon.Question) == DialogResult.Yes)
			{
				this.PopulateTableContentsFromDefaults(IsBoard); 
			}
		}

		private void contextMenuStrip1_Opening(object sender, System.ComponentModel.CancelEventArgs e) 
		{ 
			// Disable context menu if there is nothing selected 
			this.deletePropertyToolStripMenuItem.Enabled=advTree1.SelectedNodes.Count>0; 
		} 

		/// <summary>
		/// Typing on a selected, editable cell that is not yet being edited opens its editor and
		/// seeds it with the typed character. The caret is placed after that character, so the
		/// keystroke is not lost. BeginEdit raises PrepareCellEditorControl, which sets
		/// mEditorTextBox before this method reads it.
		/// </summary>
		private void advTree1_KeyPress(object sender, KeyPressEventArgs e)
		{
			if(this.advTree1.SelectedNodes.Count > 0 && this.advTree1.SelectedNodes[0].SelectedCell != null && this.advTree1.SelectedNodes[0].SelectedCell.IsEditable && !this.advTree1.SelectedNodes[0].SelectedCell.IsEditing)
			{
				for(int i = 0;i < this.advTree1.SelectedNodes[0].Cells.Count;i++)
				{
					if(this.advTree1.SelectedNodes[0].Cells[i] == this.advTree1.SelectedNodes[0].SelectedCell)
					{
						this.newText = e.KeyChar.ToString();
						this.advTree1.SelectedNodes[0].BeginEdit(i);
						if(this.mEditorTextBox != null)
						{							
							this.mEditorTextBox.Text = e.KeyChar.ToString() ;
							this.mEditorTextBox.SelectionStart = this.mEditorTextBox.TextLength;
						}
						break;
					}
				}
			}
		}
		/// <summary>
		/// Returns the index of the first selected node among the top-level nodes, or -1 when
		/// nothing is selected or the selection is a node that is not at the top level.
		/// </summary>
		private int GetSelectedRowIndex()
		{
			if(advTree1.SelectedNodes.Count > 0)
			{
				for(int i = 0 ; i < this.advTree1.Nodes.Count;i++)
				{
					if(this.advTree1.Nodes[i] == advTree1.SelectedNodes[0])
					{
						return i;
					}
				}
			}
			return -1;
		}
		/// <summary>
		/// Returns the index of the selected cell within the first selected node, or -1 when there
		/// is no selection or no matching cell.
		/// </summary>
		private int GetSelectedCellIndex()
		{
			if(advTree1.SelectedNodes.Count > 0)
			{
				for(int i = 0;i < advTree1.SelectedNodes[0].Cells.Count;i++)
				{
					if(advTree1.SelectedNodes[0].Cells[i] == this.advTree1.SelectedNodes[0].SelectedCell)
					{
						return i;
					}
				}
			}
			return -1;
		}
		/// <summary>
		/// Ends any running edit and moves one cell to the right. Returns false, without ending the
		/// edit, when there is no selection or the last cell is already selected.
		/// </summary>
		public bool SelectNextCell()
		{
			int cellIndex = GetSelectedCellIndex();
			if(cellIndex == -1)
				return false;
			if(cellIndex < this.advTree1.SelectedNodes[0].Cells.Count-1)
			{
				this.EndEdit();
				this.advTree1.SelectedNodes[0].SelectedCell = this.advTree1.SelectedNodes[0].Cells[cellIndex+1];
				return true;
			}
			else
				return false;
		}
		public void EndEdit()
		{
			if(IsEditing())
				advTree1.SelectedNode.EndEdit(false);
		}
		/// <summary>
		/// Mirrors SelectNextCell: moves one cell left and returns false at cell 0.
		/// </summary>
		public bool SelectPreviousCell()
		{
			int cellIndex = GetSelectedCellIndex();
			if(cellIndex == -1)
				return false;
			if(cellIndex > 0)
			{
				this.EndEdit();
				this.advTree1.SelectedNodes[0].SelectedCell = this.advTree1.SelectedNodes[0].Cells[cellIndex-1];
				return true;
			}
			else
				return false;
		}
		/// <summary>
		/// A row index below 1 covers both no selection (-1) and the first row. The cell index
		/// carries over, so the same column is selected in the row above.
		/// </summary>
		public bool SelectCellAbove()
		{
			int cellIndex = GetSelectedCellIndex();
			int rowIndex = GetSelectedRowIndex();
			if(cellIndex == -1 || rowIndex < 1)
				return false;
			this.EndEdit();
			this.advTree1.SelectedNodes.Clear();
			this.advTree1.SelectedNode = this.advTree1.Nodes[rowIndex-1];
			this.advTree1.SelectedNode.SelectedCell = this.advTree1.SelectedNodes[0].Cells[cellIndex];
			return true;
		}
		/// <summary>
		/// Stops at the last row or when nothing is selected. Like SelectCellAbove, it keeps the
		/// column index when moving down.
		/// </summary>
		public bool SelectCellBelow()
		{
			int cellIndex = GetSelectedCellIndex();
			int rowIndex = GetSelectedRowIndex();
			if(cellIndex == -1 || rowIndex >= this.advTree1.Nodes.Count - 1 || rowIndex == -1)
				return false;
			this.EndEdit();
			this.advTree1.SelectedNodes.Clear();
			this.advTree1.SelectedNode = this.advTree1.Nodes[rowIndex+1];
			this.advTree1.SelectedNode.SelectedCell = this.advTree1.SelectedNodes[0].Cells[cellIndex];
			return true;
		}
		private void advTree1_PreviewKeyDown(object sender, PreviewKeyDownEventArgs e)
		{
			// Delete clears the text of the selected editable cell when it is not being edited in
			// a text box, since the editor's own key events also reach this handler.
			if(e.KeyCode == Keys.Delete)
			{
				if(this.advTree1.SelectedNodes.Count > 0 && this.advTree1.SelectedNodes[0].SelectedCell != null && this.advTree1.SelectedNodes[0].SelectedCell.IsEditable)
				{
					this.advTree1.SelectedNodes[0].SelectedCell.Text = "";
				}
			}
			else if(e.KeyCode == Keys.Up && this.advTree1.IsCellEditing)
			{
				//allow scroll to the begin of the string
				this.mEditorTextBox.SelectionStart = 0;
			}
			else if(e.KeyCode == Keys.Down && this.advTree1.IsCellEditing)
			{
				//allow scroll to the end of the string
				this.mEditorTextBox.SelectionStart = this.mEditorTextBox.Text.Length;
			}
		}

		/// <summary>
		/// Runs whenever a cell editor is prepared. It keeps the editor text box for the key
		/// handlers and syncs SelectedCell to the edited cell, so GetSelectedCellIndex can find it.
		/// It also routes the editor's PreviewKeyDown to the tree's handler, so the Up and Down
		/// caret moves work inside the editor.
		/// </summary>
		private void advTree1_PrepareCellEditorControl(object sender, PrepareCellEditorEventArgs e)
		{
			this.mEditorTextBox = (TextBox)e.Editor;
			e.EditedCell.Parent.SelectedCell = e.EditedCell;
			this.mEditorTextBox.PreviewKeyDown += new PreviewKeyDownEventHandler(advTree1_PreviewKeyDown);
		}

		/// <summary>
		/// Stretches the last column to fill the rest of the tree during a drag. With a width of
		/// 947 and the last column starting at 600, it becomes 346 px. The Resized handler below
		/// uses 2 instead of 1 and yields 345.
		/// </summary>
		private void advTree1_ColumnResizing(object sender, EventArgs e)
		{
			DevComponents.AdvTree.ColumnHeader colLastColumn = advTree1.Columns[advTree1.Columns.Count-1];
			colLastColumn.Width.Absolute = this.advTree1.Width - colLastColumn.Bounds.Left - 1;
		}

		private void advTree1_ColumnResized(object sender, EventArgs e)
		{
			DevComponents.AdvTree.ColumnHeader colLastColumn = advTree1.Columns[advTree1.Columns.Count-1];
			colLastColumn.Width.Absolute = this.advTree1.Width - colLastColumn.Bounds.Left - 2;
		}

		/// <summary>
		/// Same checks as the KeyPress handler, but it opens the editor without seeding any text.
		/// </summary>
		private void advTree1_DoubleClick(object sender, EventArgs e)
		{
			if(this.advTree1.SelectedNodes.Count > 0 && this.advTree1.SelectedNodes[0].SelectedCell != null && this.advTree1.SelectedNodes[0].SelectedCell.IsEditable && !this.advTree1.SelectedNodes[0].SelectedCell.IsEditing)
			{
				for(int i = 0;i < this.advTree1.SelectedNodes[0].Cells.Count;i++)
				{
					if(this.advTree1.SelectedNodes[0].Cells[i] == this.advTree1.SelectedNodes[0].SelectedCell)
					{
						this.advTree1.SelectedNodes[0].BeginEdit(i);
						break;
					}
				}
			}
		}

		private void advTree1_CellEditEnding(object sender, CellEditEventArgs e)
		{
		}
        #endregion""
        #region Component" "Designer" "generated" "code

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Disposing the container also disposes the context menu, which was created with it.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
			this.components = new System.ComponentModel.Container();
			this.advTree1 = new DevComponents.AdvTree.AdvTree();
			this.colProperty = new DevComponents.AdvTree.ColumnHeader();
			this.colECADProperty = new DevComponents.AdvTree.ColumnHeader();
			this.colSWProperty = new DevComponents.AdvTree.ColumnHeader();
			this.colDefault = new DevComponents.AdvTree.ColumnHeader();
			this.colUnits = new DevComponents.AdvTree.ColumnHeader();
			this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.addPropertyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.deletePropertyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.resetToDefaultsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.nodDensity = new DevComponents.AdvTree.Node();
			this.cell1 = new DevComponents.AdvTree.Cell();
			this.cell2 = new DevComponents.AdvTree.Cell();
			this.cell3 = new DevComponents.AdvTree.Cell();
			this.cell4 = new DevComponents.AdvTree.Cell();
			this.nodSpecificHeat = new DevComponents.AdvTree.Node();
			this.cell5 = new DevComponents.AdvTree.Cell();
			this.cell6 = new DevComponents.AdvTree.Cell();
			this.cell7 = new DevComponents.AdvTree.Cell();
			this.cell8 = new DevComponents.AdvTree.Cell();
			this.nodConductivity = new DevComponents.AdvTree.Node();
			this.cell9 = new DevComponents.AdvTree.Cell();
			this.cell10 = new DevComponents.AdvTree.Cell();
			this.cell11 = new DevComponents.AdvTree.Cell();
			this.cell12 = new DevComponents.AdvTree.Cell();
			this.nodConDensity = new DevComponents.AdvTree.Node();
			this.cell13 = new DevComponents.AdvTree.Cell();
			this.cell14 = new DevComponents.AdvTree.Cell();
			this.cell15 = new DevComponents.AdvTree.Cell();
			this.cell16 = new DevComponents.AdvTree.Cell();
			this.nodConSpecificHeat = new DevComponents.AdvTree.Node();
			this.cell17 = new DevComponents.AdvTree.Cell();
			this.cell18 = new DevComponents.AdvTree.Cell();
			this.cell19 = new DevComponents.AdvTree.Cell();
			this.cell20 = new DevComponents.AdvTree.Cell();
			this.nodConConductivity = new DevComponents.AdvTree.Node();
			this.cell21 = new DevComponents.AdvTree.Cell();
			this.cell22 = new DevComponents.AdvTree.Cell();
			this.cell23 = new DevComponents.AdvTree.Cell();
			this.cell24 = new DevComponents.AdvTree.Cell();
			this.nodeConnector1 = new DevComponents.AdvTree.NodeConnector();
			this.elementStyle1 = new DevComponents.DotNetBar.ElementStyle();
			((System.ComponentModel.ISupportInitialize)(this.advTree1)).BeginInit();
			this.contextMenuStrip1.SuspendLayout();
			this.SuspendLayout();
			// 
			// advTree1
			// 
			this.advTree1.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline;
			this.advTree1.AllowDrop = true;
			this.advTree1.BackColor = System.Drawing.SystemColors.Window;
			// 
			// 
			// 
			this.advTree1.BackgroundStyle.Class = "TreeBorderKey";
			this.advTree1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.advTree1.CellEdit = true;
			this.advTree1.Columns.Add(this.colProperty);
			this.advTree1.Columns.Add(this.colECADProperty);
			this.advTree1.Columns.Add(this.colSWProperty);
			this.advTree1.Columns.Add(this.colDefault);
			this.advTree1.Columns.Add(this.colUnits);
			this.advTree1.ContextMenuStrip = this.contextMenuStrip1;
			this.advTree1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.advTree1.ExpandWidth = 0;
			this.advTree1.FullRowSelect = false;
			this.advTree1.GridLinesColor = System.Drawing.SystemColors.ActiveBorder;
			this.advTree1.GridRowLines = true;
			this.advTree1.KeyboardSearchEnabled = false;
			this.advTree1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY";
			this.advTree1.Location = new System.Drawing.Point(0, 0);
			this.advTree1.Name = "advTree1";
			this.advTree1.Nodes.AddRange(new DevComponents.AdvTree.Node[] {
            this.nodDensity,
            this.nodSpecificHeat,
            this.nodConductivity,
            this.nodConDensity,
            this.nodConSpecificHeat,
            this.nodConConductivity});
			this.advTree1.NodesConnector = this.nodeConnector1;
			this.advTree1.NodeStyle = this.elementStyle1;
			this.advTree1.PathSeparator = ";";
			this.advTree1.SelectionFocusAware = false;
			this.advTree1.SelectionPerCell = true;
			this.advTree1.Size = new System.Drawing.Size(947, 504);
			this.advTree1.Styles.Add(this.elementStyle1);
			this.advTree1.TabIndex = 0;
			this.advTree1.TabStop = false;
			this.advTree1.Text = "advTree1";
			this.advTree1.PrepareCellEditorControl += new DevComponents.AdvTree.PrepareCellEditorEventHandler(this.advTree1_PrepareCellEditorControl);
			this.advTree1.CellEditEnding += new DevComponents.AdvTree.CellEditEventHandler(this.advTree1_CellEditEnding);
			this.advTree1.ColumnResized += new System.EventHandler(this.advTree1_ColumnResized);
			this.advTree1.ColumnResizing += new System.EventHandler(this.advTree1_ColumnResizing);
			this.advTree1.DoubleClick += new System.EventHandler(this.advTree1_DoubleClick);
			this.advTree1.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.advTree1_KeyPress);
			this.advTree1.PreviewKeyDown += new System.Windows.Forms.PreviewKeyDownEventHandler(this.advTree1_PreviewKeyDown);
			// 
			// colProperty
			// 
			this.colProperty.CellsBackColor = System.Drawing.SystemColors.ControlDark;
			this.colProperty.Name = "colProperty";
			this.colProperty.Width.Absolute = 150;
			// 
			// colECADProperty
			// 
			this.colECADProperty.CellsBackColor = System.Drawing.SystemColors.Window;
			this.colECADProperty.Name = "colECADProperty";
			this.colECADProperty.Text = "ECAD Property Name";
			this.colECADProperty.Width.Absolute = 150;
			// 
			// colSWProperty
			// 
			this.colSWProperty.Name = "colSWProperty";
			this.colSWProperty.Text = "Custom Property Name";
			this.colSWProperty.Width.Absolute = 150;
			// 
			// colDefault
			// 
			this.colDefault.Name = "colDefault";
			this.colDefault.Text = "Default Value";
			this.colDefault.Width.Absolute = 150;
			// 
			// colUnits
			// 
			this.colUnits.Name = "colUnits";
			this.colUnits.Text = "Units";
			this.colUnits.Width.Absolute = 150;
			// 
			// contextMenuStrip1
			// 
			this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.addPropertyToolStripMenuItem,
            this.deletePropertyToolStripMenuItem,
            this.resetToDefaultsToolStripMenuItem});
			this.contextMenuStrip1.Name = "contextMenuStrip1";
			this.contextMenuStrip1.Size = new System.Drawing.Size(166, 70);
			this.contextMenuStrip1.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStrip1_Opening);
			// 
			// addPropertyToolStripMenuItem
			// 
			this.addPropertyToolStripMenuItem.Name = "addPropertyToolStripMenuItem";
			this.addPropertyToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
			this.addPropertyToolStripMenuItem.Text = "Add Property";
			this.addPropertyToolStripMenuItem.Click += new System.EventHandler(this.addPropertyToolStripMenuItem_Click);
			// 
			// deletePropertyToolStripMenuItem
			// 
			this.deletePropertyToolStripMenuItem.Name = "deletePropertyToolStripMenuItem";
			this.deletePropertyToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
			this.deletePropertyToolStripMenuItem.Text = "Delete Property";
			this.deletePropertyToolStripMenuItem.Click += new System.EventHandler(this.deletePropertyToolStripMenuItem_Click);
			// 
			// resetToDefaultsToolStripMenuItem
			// 
			this.resetToDefaultsToolStripMenuItem.Name = "resetToDefaultsToolStripMenuItem";
			this.resetToDefaultsToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
			this.resetToDefaultsToolStripMenuItem.Text = "Reset To Defaults";
			this.resetToDefaultsToolStripMenuItem.Click += new System.EventHandler(this.resetToDefaultsToolStripMenuItem_Click);
			// 
			// nodDensity
			// 
			this.nodDensity.Cells.Add(this.cell1);
			this.nodDensity.Cells.Add(this.cell2);
			this.nodDensity.Cells.Add(this.cell3);
			this.nodDensity.Cells.Add(this.cell4);
			this.nodDensity.Name = "nodDensity";
			this.nodDensity.Text = "Dielectric Material Density";
			// 
			// cell1
			// 
			this.cell1.Name = "cell1";
			this.cell1.StyleMouseOver = null;
			this.cell1.Text = "ECAD-DielectricDensity";
			// 
			// cell2
			// 
			this.cell2.Name = "cell2";
			this.cell2.StyleMouseOver = null;
			this.cell2.Text = "SW-DielectricDensity";
			// 
			// cell3
			// 
			this.cell3.Name = "cell3";
			this.cell3.StyleMouseOver = null;
			this.cell3.Text = "1200";
			// 
			// cell4
			// 
			this.cell4.Name = "cell4";
			this.cell4.StyleMouseOver = null;
			this.cell4.Text = "kg/m^3";
			// 
			// nodSpecificHeat
			// 
			this.nodSpecificHeat.Cells.Add(this.cell5);
			this.nodSpecificHeat.Cells.Add(this.cell6);
			this.nodSpecificHeat.Cells.Add(this.cell7);
			this.nodSpecificHeat.Cells.Add(this.cell8);
			this.nodSpecificHeat.Name = "nodSpecificHeat";
			this.nodSpecificHeat.Text = "Dielectric Material Specific Heat";
			// 
			// cell5
			// 
			this.cell5.Name = "cell5";
			this.cell5.StyleMouseOver = null;
			// 
			// cell6
			// 
			this.cell6.Name = "cell6";
			this.cell6.StyleMouseOver = null;
			// 
			// cell7
			// 
			this.cell7.Name = "cell7";
			this.cell7.StyleMouseOver = null;
			// 
			// cell8
			// 
			this.cell8.Name = "cell8";
			this.cell8.StyleMouseOver = null;
			// 
			// nodConductivity
			// 
			this.nodConductivity.Cells.Add(this.cell9);
			this.nodConductivity.Cells.Add(this.cell10);
			this.nodConductivity.Cells.Add(this.cell11);
			this.nodConductivity.Cells.Add(this.cell12);
			this.nodConductivity.Name = "nodConductivity";
			this.nodConductivity.Text = "Dielectric Material Conductivity";
			// 
			// cell9
			// 
			this.cell9.Name = "cell9";
			this.cell9.StyleMouseOver = null;
			// 
			// cell10
			// 
			this.cell10.Name = "cell10";
			this.cell10.StyleMouseOver = null;
			// 
			// cell11
			// 
			this.cell11.Name = "cell11";
			this.cell11.StyleMouseOver = null;
			// 
			// cell12
			// 
			this.cell12.Name = "cell12";
			this.cell12.StyleMouseOver = null;
			// 
			// nodConDensity
			// 
			this.nodConDensity.Cells.Add(this.cell13);
			this.nodConDensity.Cells.Add(this.cell14);
			this.nodConDensity.Cells.Add(this.cell15);
			this.nodConDensity.Cells.Add(this.cell16);
			this.nodConDensity.Editable = false;
			this.nodConDensity.Name = "nodConDensity";
			this.nodConDensity.Text = "Conductor Material Density";
			// 
			// cell13
			// 
			this.cell13.Name = "cell13";
			this.cell13.StyleMouseOver = null;
			// 
			// cell14
			// 
			this.cell14.Name = "cell14";
			this.cell14.StyleMouseOver = null;
			// 
			// cell15
			// 
			this.cell15.Name = "cell15";
			this.cell15.StyleMouseOver = null;
			// 
			// cell16
			// 
			this.cell16.Name = "cell16";
			this.cell16.StyleMouseOver = null;
			// 
			// nodConSpecificHeat
			// 
			this.nodConSpecificHeat.Cells.Add(this.cell17);
			this.nodConSpecificHeat.Cells.Add(this.cell18);
			this.nodConSpecificHeat.Cells.Add(this.cell19);
			this.nodConSpecificHeat.Cells.Add(this.cell20);
			this.nodConSpecificHeat.Name = "nodConSpecificHeat";
			this.nodConSpecificHeat.Text = "Conductor Material Specific Heat";
			// 
			// cell17
			// 
			this.cell17.Name = "cell17";
			this.cell17.StyleMouseOver = null;
			// 
			// cell18
			// 
			this.cell18.Name = "cell18";
			this.cell18.StyleMouseOver = null;
			// 
			// cell19
			// 
			this.cell19.Name = "cell19";
			this.cell19.StyleMouseOver = null;
			// 
			// cell20
			// 
			this.cell20.Name = "cell20";
			this.cell20.StyleMouseOver = null;
			// 
			// nodConConductivity
			// 
			this.nodConConductivity.Cells.Add(this.cell21);
			this.nodConConductivity.Cells.Add(this.cell22);
			this.nodConConductivity.Cells.Add(this.cell23);
			this.nodConConductivity.Cells.Add(this.cell24);
			this.nodConConductivity.Name = "nodConConductivity";
			this.nodConConductivity.Text = "Conductor Material Conductivity";
			// 
			// cell21
			// 
			this.cell21.Name = "cell21";
			this.cell21.StyleMouseOver = null;
			// 
			// cell22
			// 
			this.cell22.Name = "cell22";
			this.cell22.StyleMouseOver = null;
			// 
			// cell23
			// 
			this.cell23.Name = "cell23";
			this.cell23.StyleMouseOver = null;
			// 
			// cell24
			// 
			this.cell24.Name = "cell24";
			this.cell24.StyleMouseOver = null;
			// 
			// nodeConnector1
			// 
			this.nodeConnector1.LineColor = System.Drawing.SystemColors.ControlText;
			// 
			// elementStyle1
			// 
			this.elementStyle1.Class = "";
			this.elementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square;
			this.elementStyle1.Name = "elementStyle1";
			this.elementStyle1.TextColor = System.Drawing.SystemColors.ControlText;
			// 
			// ctlCustomProperties
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.SystemColors.Control;
			this.Controls.Add(this.advTree1);
			this.Name = "ctlCustomProperties";
			this.Size = new System.Drawing.Size(947, 504);
			((System.ComponentModel.ISupportInitialize)(this.advTree1)).EndInit();
			this.contextMenuStrip1.ResumeLayout(false);
			this.ResumeLayout(false);

        }
        #endregion

        #endregion

        private System.ComponentModel.IContainer components;
        /// <summary>
        /// The designer fills this tree with five columns and six sample rows.
        /// PopulateTableByDelimitedString clears those rows when it loads new content.
        /// </summary>
        private AdvTree advTree1;
        private DevComponents.AdvTree.ColumnHeader colProperty;
        private DevComponents.AdvTree.ColumnHeader colECADProperty;
        private DevComponents.AdvTree.ColumnHeader colSWProperty;
        private DevComponents.AdvTree.ColumnHeader colDefault;
        private DevComponents.AdvTree.ColumnHeader colUnits;
        /// <summary>
        /// These designer rows only exist until the tree's nodes are cleared or repopulated.
        /// </summary>
        private Node nodDensity;
        private Node nodSpecificHeat;
        private Node nodConductivity;
        private Node nodConDensity;
        private Node nodConSpecificHeat;
        private Node nodConConductivity;
        private NodeConnector nodeConnector1;
        private DevComponents.DotNetBar.ElementStyle elementStyle1;
		/// <summary>
		/// Designer cells for the sample rows; only cell1 to cell4 carry text.
		/// </summary>
		private Cell cell1;
		private Cell cell2;
		private Cell cell3;
		private Cell cell4;
		private Cell cell5;
		private Cell cell6;
		private Cell cell7;
		private Cell cell8;
		private Cell cell9;
		private Cell cell10;
		private Cell cell11;
		private Cell cell12;
		private Cell cell13;
		private Cell cell14;
		private Cell cell15;
		private Cell cell16;
		private Cell cell17;
		private Cell cell18;
		private Cell cell19;
		private Cell cell20;
		private Cell cell21;
		private Cell cell22;
		private Cell cell23;
		private Cell cell24;
		private ContextMenuStrip contextMenuStrip1;
		private ToolStripMenuItem addPropertyToolStripMenuItem;
		private ToolStripMenuItem deletePropertyToolStripMenuItem;
		private ToolStripMenuItem resetToDefaultsToolStripMenuItem;
	}
}
