/*
 * Shows QuickBooks records and local objects of one kind side by side in two Infragistics grids
 * and links them by drag and drop. The toolbar chooses the kind (clients, one vendor type, service
 * or travel rates, parts) and a linked or unlinked filter, and every choice rebuilds both tables
 * from the Util caches in RefreshListData. Dropping rows onto the other grid links them through
 * the maps in Util.QBI, and dropping onto a grid's fixed add row imports or exports instead. Each
 * change is saved by replacing Util.QBI with the result of Save. The name-cell buttons open detail
 * dialogs used for unlinking.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data;

using GARRATO.GarroNex.BLL;


using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinToolbars;

using Resources;



namespace GarroNex.PlugIn.QBI
{
	/// <summary>
	/// Links GarroNex objects with QuickBooks objects.
	/// </summary>
	public class Map : System.Windows.Forms.Form
	{
		#region Members
		private System.Windows.Forms.Panel pnlMain;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea udmMain;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea udmRight;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea udmLeft;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea udmBottom;
		private Infragistics.Win.UltraWinGrid.UltraGrid grdLeft;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager ultraToolbarsManager1;
		private Infragistics.Win.UltraWinGrid.UltraGrid grdRight;
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Local rows for the current view, with a Guid ID, a name and a linked flag; bound to
		/// grdRight.
		/// </summary>
		private DataTable AyaDT;
		/// <summary>
		/// QuickBooks rows for the current view, with a string ID, a name and a linked flag; bound
		/// to grdLeft.
		/// </summary>
		private DataTable QBDT;
		/// <summary>
		/// Vendor type shown while retailtype is Vendor; set only by ShowVendorMap and also passed
		/// to vendor imports.
		/// </summary>
		private VendorTypes retailvendortype;
		/// <summary>
		/// Starts at All, the enum's zero value, so every row is listed until a filter tool is
		/// used.
		/// </summary>
		private LinkFilter contentfilter;
		/// <summary>
		/// Rate type listed while retailtype is Rate; set by the service and travel rate tools.
		/// </summary>
		private RateTypes retailratetype;
		/// <summary>
		/// One flag for both grids, set by a MouseDown on a row and cleared by MouseUp.
		/// </summary>
		private bool isRow;
		/// <summary>
		/// Starting at Client means the first RefreshListData lists clients.
		/// </summary>
		private RootObjectTypes retailtype = RootObjectTypes.Client;
		private Guid retailvendorid = Guid.Empty;
		#endregion

		#region	Structures
		/// <summary>
		/// Chosen by the three option-set tools in ToolClick and read only by IsRowWanted.
		/// </summary>
		private enum LinkFilter
		{
			All=0,
			Unlinked=1,
			Linked=2
		}
		/// <summary>
		/// Drag payload item for a QuickBooks row; the ID stays a string, as it is in QBDT.
		/// </summary>
		public struct QBNameID
		{
			public string Name;
			public string ID;
		}
		/// <summary>
		/// Drag payload item for a local row, carrying the Guid from AyaDT.
		/// </summary>
		public struct AyaNameID
		{
			public string Name;
			public Guid ID;
		}
		/// <summary>
		/// Object handed to DoDragDrop. DragEnter accepts a drag only when data of this type is
		/// present, and DragDrop reads Source to reject drops on the grid the drag started from.
		/// </summary>
		public class GridRowMoveData
		{
			Infragistics.Win.UltraWinGrid.UltraGrid _source;
			System.Collections.ArrayList _rows;
			bool _QB;


			/// <summary>
			/// The selected rows are copied into Rows here, so IsQBData must be right at
			/// construction time.
			/// </summary>
			public GridRowMoveData(Infragistics.Win.UltraWinGrid.UltraGrid source,bool IsQBData)
			{
				if(source == null )
					throw new ArgumentNullException("source");
				_QB=IsQBData;
				_source = source;
				_rows = DataRowList();
			}

			public Infragistics.Win.UltraWinGrid.UltraGrid Source
			{
				get { return _source; }
			}

			public System.Collections.ArrayList Rows
			{
				get	{ return _rows; }
			}


			System.Collections.ArrayList DataRowList()
			{
				// Only selected rows are captured, when the drag starts; a later change to the
				// selection does not alter data already being dragged.
				System.Collections.ArrayList q = new System.Collections.ArrayList(this.Source.Selected.Rows.Count);
				for(int i = 0; i < this.Source.Selected.Rows.Count; i++)
				{
					// The ID cell holds a string in the QuickBooks table and a Guid in the Aya
					// table, so the flag must match the grid's data source or the cast on the Guid
					// branch fails.
					if(_QB)
					{
						QBNameID qb;
						qb=new QBNameID();
						qb.ID=this.Source.Selected.Rows[i].Cells[StringTable.GetString(8335)].Value.ToString();
						qb.Name=this.Source.Selected.Rows[i].Cells[StringTable.GetString(1186)].Value.ToString();
						q.Add(qb);
					}
					else
					{
						AyaNameID aya;
						aya = new AyaNameID();
						aya.ID = (Guid)this.Source.Selected.Rows[i].Cells[StringTable.GetString(8335)].Value;
						aya.Name = this.Source.Selected.Rows[i].Cells[StringTable.GetString(1186)].Value.ToString();
						q.Add(aya);
					}
				}
				return q;
			}

		}
		#endregion

		public Map()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();


			// Both tables share the same column keys, so GridRowMoveData and the drop handlers can
			// read ID and name cells the same way; only the ID column type differs, Guid for Aya
			// and string for QuickBooks.
			AyaDT = new DataTable(StringTable.GetString(12318));
			AyaDT.Columns.Add(StringTable.GetString(8335),typeof(Guid));
			AyaDT.Columns.Add(StringTable.GetString(1186),typeof(string));
			AyaDT.Columns.Add(StringTable.GetString(9831),typeof(bool));
			AyaDT.DefaultView.Sort = StringTable.GetString(17474);


			
			QBDT = new DataTable(StringTable.GetString(12346));
			QBDT.Columns.Add(StringTable.GetString(8335),typeof(string));
			QBDT.Columns.Add(StringTable.GetString(1186),typeof(string));
			QBDT.Columns.Add(StringTable.GetString(9831),typeof(bool));
			QBDT.DefaultView.Sort = StringTable.GetString(17474);

			
			// The left grid shows QuickBooks data and the right grid shows Aya data; the drop
			// handlers and the IsQBData flag depend on this pairing.
			grdLeft.DataSource=QBDT;
			grdRight.DataSource=AyaDT;

			SetupGrid(grdLeft);
			// SetupGrid runs after the data sources are set because it looks up band columns by
			// the table column keys.
			SetupGrid(grdRight);

			// Text set in the template add row acts as the drop target label; a drop on this row
			// means import or export instead of link.
			grdLeft.DisplayLayout.Rows.TemplateAddRow.Cells[StringTable.GetString(1186)].Value=StringTable.GetString(17568);
			grdRight.DisplayLayout.Rows.TemplateAddRow.Cells[StringTable.GetString(1186)].Value=StringTable.GetString(17491);

		
		}

		/// <summary>
		/// Hides the ID and linked columns, shows the name column as buttons so a click raises
		/// ClickCellButton, and switches the add row's name cell to Edit style so it shows its
		/// label text rather than a button.
		/// </summary>
		void SetupGrid(UltraGrid Grid)
		{
			Grid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.True;
			Grid.DisplayLayout.CaptionAppearance.TextHAlign = Infragistics.Win.HAlign.Left;

			Grid.DisplayLayout.Bands[0].Columns[StringTable.GetString(8335)].Hidden = true;
			Grid.DisplayLayout.Bands[0].Columns[StringTable.GetString(9831)].Hidden = true;
			Grid.DisplayLayout.Bands[0].Columns[StringTable.GetString(1186)].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Button;

			Grid.DisplayLayout.Override.TemplateAddRowAppearance.BackColor = System.Drawing.SystemColors.Window;

			Grid.DisplayLayout.Rows.TemplateAddRow.Cells[StringTable.GetString(1186)].Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;

			//make all template add row items bold
			Grid.DisplayLayout.Rows.TemplateAddRow.Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True;

			//Set up the separator to be a highlighted row
			Grid.DisplayLayout.Override.SpecialRowSeparatorHeight = 15;
			// A tall separator in the control colour sets the fixed add row apart from the data
			// rows.
			Grid.DisplayLayout.Override.SpecialRowSeparatorAppearance.BackColor = System.Drawing.SystemColors.Control;

		}

		/// <summary>
		/// Disposing the designer container also disposes ultraToolbarsManager1, which was created
		/// with that container.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Designer code that builds the grids, dock areas and toolbar tools and wires every
		/// handler in this class. Tool keys come from StringTable and ToolClick compares them
		/// against the same StringTable keys, so a key changed here must change there too.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.OptionSet optionSet1 = new Infragistics.Win.UltraWinToolbars.OptionSet(StringTable.GetString(11690));
			Infragistics.Win.UltraWinToolbars.UltraToolbar ultraToolbar1 = new Infragistics.Win.UltraWinToolbars.UltraToolbar(StringTable.GetString(11703));
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool1 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(StringTable.GetString(11714));
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool2 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(StringTable.GetString(11727));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(11736));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(11755));
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool3 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(StringTable.GetString(11714));
			Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Map));
			Infragistics.Win.Appearance appearance31 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool3 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(11788));
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool4 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(StringTable.GetString(11803));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool4 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(11830));
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool5 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(StringTable.GetString(11841));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool5 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(11788));
			Infragistics.Win.Appearance appearance32 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance33 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool6 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(11830));
			Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance35 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool6 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(StringTable.GetString(11727));
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool(StringTable.GetString(11856), StringTable.GetString(11690));
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool(StringTable.GetString(11913), StringTable.GetString(11690));
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool3 = new Infragistics.Win.UltraWinToolbars.StateButtonTool(StringTable.GetString(11948), StringTable.GetString(11690));
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool4 = new Infragistics.Win.UltraWinToolbars.StateButtonTool(StringTable.GetString(11913), StringTable.GetString(11690));
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool5 = new Infragistics.Win.UltraWinToolbars.StateButtonTool(StringTable.GetString(11948), StringTable.GetString(11690));
			Infragistics.Win.UltraWinToolbars.StateButtonTool stateButtonTool6 = new Infragistics.Win.UltraWinToolbars.StateButtonTool(StringTable.GetString(11856), StringTable.GetString(11690));
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool7 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(StringTable.GetString(11841));
			Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance37 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool7 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(11987));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool8 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12014));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool9 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12031));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool10 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12060));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool11 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12111));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool12 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(11987));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool13 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12014));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool14 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12031));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool15 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12060));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool16 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12111));
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool8 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(StringTable.GetString(11803));
			Infragistics.Win.Appearance appearance38 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance39 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool17 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12132));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool18 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12157));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool19 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12132));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool20 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12157));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool21 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(11736));
			Infragistics.Win.UltraWinToolbars.PopupMenuTool popupMenuTool9 = new Infragistics.Win.UltraWinToolbars.PopupMenuTool(StringTable.GetString(12180));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool22 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12203));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool23 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12224));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool24 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12243));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool25 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12203));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool26 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12224));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool27 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(12243));
			Infragistics.Win.UltraWinToolbars.ButtonTool buttonTool28 = new Infragistics.Win.UltraWinToolbars.ButtonTool(StringTable.GetString(11755));
			this.pnlMain = new System.Windows.Forms.Panel();
			this.grdRight = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.grdLeft = new Infragistics.Win.UltraWinGrid.UltraGrid();
			this.udmMain = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.ultraToolbarsManager1 = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this.udmRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.udmLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.udmBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.pnlMain.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.grdRight)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.grdLeft)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).BeginInit();
			this.SuspendLayout();
			// 
			// pnlMain
			// 
			this.pnlMain.Controls.Add(this.grdRight);
			this.pnlMain.Controls.Add(this.grdLeft);
			this.pnlMain.Cursor = System.Windows.Forms.Cursors.Default;
			this.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill;
			this.pnlMain.Location = new System.Drawing.Point(0, 26);
			this.pnlMain.Name = StringTable.GetString(12274);
			this.pnlMain.Size = new System.Drawing.Size(632, 427);
			this.pnlMain.TabIndex = 0;
			// 
			// grdRight
			// 
			this.grdRight.AllowDrop = true;
			appearance1.BackColor = System.Drawing.SystemColors.Window;
			appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			this.grdRight.DisplayLayout.Appearance = appearance1;
			this.grdRight.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
			appearance2.BackColor = System.Drawing.Color.Yellow;
			appearance2.BackColor2 = System.Drawing.Color.Red;
			appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance2.FontData.BoldAsString = "True";
			appearance2.FontData.SizeInPoints = 12F;
			appearance2.ForeColor = System.Drawing.Color.Black;
			this.grdRight.DisplayLayout.CaptionAppearance = appearance2;
			this.grdRight.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			appearance3.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance3.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance3.BorderColor = System.Drawing.SystemColors.Window;
			this.grdRight.DisplayLayout.GroupByBox.Appearance = appearance3;
			appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
			this.grdRight.DisplayLayout.GroupByBox.BandLabelAppearance = appearance4;
			this.grdRight.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			appearance5.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance5.BackColor2 = System.Drawing.SystemColors.Control;
			appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance5.ForeColor = System.Drawing.SystemColors.GrayText;
			this.grdRight.DisplayLayout.GroupByBox.PromptAppearance = appearance5;
			this.grdRight.DisplayLayout.MaxColScrollRegions = 1;
			this.grdRight.DisplayLayout.MaxRowScrollRegions = 1;
			appearance6.BackColor = System.Drawing.SystemColors.Window;
			appearance6.ForeColor = System.Drawing.SystemColors.ControlText;
			this.grdRight.DisplayLayout.Override.ActiveCellAppearance = appearance6;
			appearance7.BackColor = System.Drawing.SystemColors.Highlight;
			appearance7.ForeColor = System.Drawing.SystemColors.HighlightText;
			this.grdRight.DisplayLayout.Override.ActiveRowAppearance = appearance7;
			this.grdRight.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnBottom;
			this.grdRight.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			this.grdRight.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
			this.grdRight.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.grdRight.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			appearance8.BackColor = System.Drawing.SystemColors.Window;
			this.grdRight.DisplayLayout.Override.CardAreaAppearance = appearance8;
			appearance9.BorderColor = System.Drawing.Color.Silver;
			appearance9.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
			this.grdRight.DisplayLayout.Override.CellAppearance = appearance9;
			this.grdRight.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			this.grdRight.DisplayLayout.Override.CellPadding = 0;
			appearance10.BackColor = System.Drawing.SystemColors.Control;
			appearance10.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance10.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance10.BorderColor = System.Drawing.SystemColors.Window;
			this.grdRight.DisplayLayout.Override.GroupByRowAppearance = appearance10;
			appearance11.TextHAlignAsString = "Center";
			this.grdRight.DisplayLayout.Override.HeaderAppearance = appearance11;
			this.grdRight.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
			this.grdRight.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance12.BackColor = System.Drawing.Color.Yellow;
			appearance12.BackColor2 = System.Drawing.Color.Red;
			appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance12.FontData.BoldAsString = "True";
			appearance12.ForeColor = System.Drawing.Color.Black;
			this.grdRight.DisplayLayout.Override.HotTrackRowAppearance = appearance12;
			appearance13.BackColor = System.Drawing.SystemColors.Window;
			appearance13.BorderColor = System.Drawing.Color.Silver;
			this.grdRight.DisplayLayout.Override.RowAppearance = appearance13;
			this.grdRight.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
			this.grdRight.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.grdRight.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.grdRight.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.SingleAutoDrag;
			appearance14.BackColor = System.Drawing.Color.White;
			this.grdRight.DisplayLayout.Override.TemplateAddRowAppearance = appearance14;
			this.grdRight.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
			this.grdRight.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.grdRight.Location = new System.Drawing.Point(5, 3);
			this.grdRight.Name = StringTable.GetString(12303);
			this.grdRight.Size = new System.Drawing.Size(177, 231);
			this.grdRight.TabIndex = 0;
			this.grdRight.Text = StringTable.GetString(12318);
			this.grdRight.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.grdRight_InitializeRow);
			this.grdRight.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.grdRight_ClickCellButton);
			this.grdRight.DragDrop += new System.Windows.Forms.DragEventHandler(this.grdRight_DragDrop);
			this.grdRight.DragEnter += new System.Windows.Forms.DragEventHandler(this.grdRight_DragEnter);
			this.grdRight.MouseDown += new System.Windows.Forms.MouseEventHandler(this.grdRight_MouseDown);
			this.grdRight.MouseMove += new System.Windows.Forms.MouseEventHandler(this.grdRight_MouseMove);
			this.grdRight.MouseUp += new System.Windows.Forms.MouseEventHandler(this.grdRight_MouseUp);
			// 
			// grdLeft
			// 
			this.grdLeft.AllowDrop = true;
			appearance15.BackColor = System.Drawing.SystemColors.Window;
			appearance15.BorderColor = System.Drawing.SystemColors.InactiveCaption;
			this.grdLeft.DisplayLayout.Appearance = appearance15;
			this.grdLeft.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
			this.grdLeft.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			appearance16.BackColor = System.Drawing.Color.White;
			appearance16.FontData.BoldAsString = "True";
			appearance16.FontData.SizeInPoints = 12F;
			appearance16.ForeColor = System.Drawing.Color.Black;
			this.grdLeft.DisplayLayout.CaptionAppearance = appearance16;
			this.grdLeft.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			appearance17.BackColor = System.Drawing.SystemColors.ActiveBorder;
			appearance17.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance17.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance17.BorderColor = System.Drawing.SystemColors.Window;
			this.grdLeft.DisplayLayout.GroupByBox.Appearance = appearance17;
			appearance18.ForeColor = System.Drawing.SystemColors.GrayText;
			this.grdLeft.DisplayLayout.GroupByBox.BandLabelAppearance = appearance18;
			this.grdLeft.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.grdLeft.DisplayLayout.GroupByBox.Hidden = true;
			appearance19.BackColor = System.Drawing.SystemColors.ControlLightLight;
			appearance19.BackColor2 = System.Drawing.SystemColors.Control;
			appearance19.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance19.ForeColor = System.Drawing.SystemColors.GrayText;
			this.grdLeft.DisplayLayout.GroupByBox.PromptAppearance = appearance19;
			this.grdLeft.DisplayLayout.MaxColScrollRegions = 1;
			this.grdLeft.DisplayLayout.MaxRowScrollRegions = 1;
			appearance20.BackColor = System.Drawing.SystemColors.Window;
			appearance20.ForeColor = System.Drawing.SystemColors.ControlText;
			this.grdLeft.DisplayLayout.Override.ActiveCellAppearance = appearance20;
			appearance21.BackColor = System.Drawing.SystemColors.Highlight;
			appearance21.ForeColor = System.Drawing.SystemColors.HighlightText;
			this.grdLeft.DisplayLayout.Override.ActiveRowAppearance = appearance21;
			this.grdLeft.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnBottom;
			this.grdLeft.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			this.grdLeft.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
			this.grdLeft.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
			this.grdLeft.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
			appearance22.BackColor = System.Drawing.SystemColors.Window;
			this.grdLeft.DisplayLayout.Override.CardAreaAppearance = appearance22;
			appearance23.BorderColor = System.Drawing.Color.Silver;
			appearance23.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
			this.grdLeft.DisplayLayout.Override.CellAppearance = appearance23;
			this.grdLeft.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
			this.grdLeft.DisplayLayout.Override.CellPadding = 0;
			appearance24.BackColor = System.Drawing.SystemColors.Control;
			appearance24.BackColor2 = System.Drawing.SystemColors.ControlDark;
			appearance24.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance24.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			appearance24.BorderColor = System.Drawing.SystemColors.Window;
			this.grdLeft.DisplayLayout.Override.GroupByRowAppearance = appearance24;
			appearance25.TextHAlignAsString = "Center";
			this.grdLeft.DisplayLayout.Override.HeaderAppearance = appearance25;
			this.grdLeft.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
			this.grdLeft.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
			appearance26.BackColor = System.Drawing.Color.DarkGreen;
			appearance26.FontData.BoldAsString = "True";
			appearance26.ForeColor = System.Drawing.Color.White;
			this.grdLeft.DisplayLayout.Override.HotTrackRowAppearance = appearance26;
			appearance27.BorderColor = System.Drawing.Color.Silver;
			this.grdLeft.DisplayLayout.Override.RowAppearance = appearance27;
			this.grdLeft.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True;
			this.grdLeft.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.grdLeft.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
			this.grdLeft.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.SingleAutoDrag;
			appearance28.BackColor = System.Drawing.SystemColors.ControlLight;
			this.grdLeft.DisplayLayout.Override.TemplateAddRowAppearance = appearance28;
			this.grdLeft.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
			this.grdLeft.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.grdLeft.Location = new System.Drawing.Point(211, 3);
			this.grdLeft.Name = StringTable.GetString(12333);
			this.grdLeft.Size = new System.Drawing.Size(190, 235);
			this.grdLeft.TabIndex = 0;
			this.grdLeft.Text = StringTable.GetString(12346);
			this.grdLeft.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.grdLeft_InitializeRow);
			this.grdLeft.ClickCellButton += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.grdLeft_ClickCellButton);
			this.grdLeft.DragDrop += new System.Windows.Forms.DragEventHandler(this.grdLeft_DragDrop);
			this.grdLeft.DragEnter += new System.Windows.Forms.DragEventHandler(this.grdLeft_DragEnter);
			this.grdLeft.MouseDown += new System.Windows.Forms.MouseEventHandler(this.grdLeft_MouseDown);
			this.grdLeft.MouseMove += new System.Windows.Forms.MouseEventHandler(this.grdLeft_MouseMove);
			this.grdLeft.MouseUp += new System.Windows.Forms.MouseEventHandler(this.grdLeft_MouseUp);
			// 
			// udmMain
			// 
			this.udmMain.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.udmMain.BackColor = System.Drawing.SystemColors.Control;
			this.udmMain.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this.udmMain.ForeColor = System.Drawing.SystemColors.ControlText;
			this.udmMain.Location = new System.Drawing.Point(0, 26);
			this.udmMain.Name = StringTable.GetString(12367);
			this.udmMain.Size = new System.Drawing.Size(0, 427);
			this.udmMain.ToolbarsManager = this.ultraToolbarsManager1;
			// 
			// ultraToolbarsManager1
			// 
			this.ultraToolbarsManager1.DesignerFlags = 1;
			this.ultraToolbarsManager1.DockWithinContainer = this;
			this.ultraToolbarsManager1.DockWithinContainerBaseType = typeof(System.Windows.Forms.Form);
			optionSet1.AllowAllUp = false;
			this.ultraToolbarsManager1.OptionSets.Add(optionSet1);
			this.ultraToolbarsManager1.ShowFullMenusDelay = 500;
			ultraToolbar1.DockedColumn = 0;
			ultraToolbar1.DockedRow = 0;
			ultraToolbar1.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																										   popupMenuTool1,
																										   popupMenuTool2,
																										   buttonTool1,
																										   buttonTool2});
			ultraToolbar1.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar1.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar1.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			ultraToolbar1.Text = StringTable.GetString(11703);
			this.ultraToolbarsManager1.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
																												  ultraToolbar1});
			popupMenuTool3.Settings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.True;
			appearance29.BackColor = System.Drawing.Color.Red;
			appearance29.BackColor2 = System.Drawing.Color.Yellow;
			appearance29.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
			appearance29.FontData.BoldAsString = "True";
			appearance29.FontData.Name = "Verdana";
			appearance29.FontData.SizeInPoints = 16F;
			appearance29.ForeColor = System.Drawing.Color.Black;
			appearance29.ImageVAlign = Infragistics.Win.VAlign.Top;
			appearance29.TextHAlignAsString = "Left";
			popupMenuTool3.Settings.SideStripAppearance = appearance29;
			popupMenuTool3.Settings.SideStripText = StringTable.GetString(12318);
			popupMenuTool3.Settings.SideStripWidth = 18;
			appearance30.Image = resources.GetObject(StringTable.GetString(12448));
			popupMenuTool3.SharedPropsInternal.AppearancesLarge.Appearance = appearance30;
			appearance31.Image = resources.GetObject(StringTable.GetString(12485));
			popupMenuTool3.SharedPropsInternal.AppearancesSmall.Appearance = appearance31;
			popupMenuTool3.SharedPropsInternal.Caption = StringTable.GetString(12522);
			popupMenuTool3.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways;
			popupMenuTool3.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																								buttonTool3,
																								popupMenuTool4,
																								buttonTool4,
																								popupMenuTool5});
			appearance32.Image = resources.GetObject(StringTable.GetString(12537));
			buttonTool5.SharedPropsInternal.AppearancesLarge.Appearance = appearance32;
			appearance33.Image = resources.GetObject(StringTable.GetString(12574));
			buttonTool5.SharedPropsInternal.AppearancesSmall.Appearance = appearance33;
			buttonTool5.SharedPropsInternal.Caption = StringTable.GetString(12611);
			appearance34.Image = resources.GetObject(StringTable.GetString(12628));
			buttonTool6.SharedPropsInternal.AppearancesLarge.Appearance = appearance34;
			appearance35.Image = resources.GetObject(StringTable.GetString(12665));
			buttonTool6.SharedPropsInternal.AppearancesSmall.Appearance = appearance35;
			buttonTool6.SharedPropsInternal.Caption = StringTable.GetString(12702);
			popupMenuTool6.SharedPropsInternal.Caption = StringTable.GetString(12715);
			stateButtonTool1.Checked = true;
			stateButtonTool1.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
			stateButtonTool2.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
			stateButtonTool3.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
			popupMenuTool6.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																							   stateButtonTool1,
																							   stateButtonTool2,
																							   stateButtonTool3});
			stateButtonTool4.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
			stateButtonTool4.OptionSetKey = StringTable.GetString(11690);
			stateButtonTool4.SharedPropsInternal.Caption = StringTable.GetString(12726);
			stateButtonTool5.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
			stateButtonTool5.OptionSetKey = StringTable.GetString(11690);
			stateButtonTool5.SharedPropsInternal.Caption = StringTable.GetString(12763);
			stateButtonTool6.Checked = true;
			stateButtonTool6.MenuDisplayStyle = Infragistics.Win.UltraWinToolbars.StateButtonMenuDisplayStyle.DisplayToolImage;
			stateButtonTool6.OptionSetKey = StringTable.GetString(11690);
			stateButtonTool6.SharedPropsInternal.Caption = StringTable.GetString(12804);
			appearance36.Image = resources.GetObject(StringTable.GetString(12863));
			popupMenuTool7.SharedPropsInternal.AppearancesLarge.Appearance = appearance36;
			appearance37.Image = resources.GetObject(StringTable.GetString(12900));
			popupMenuTool7.SharedPropsInternal.AppearancesSmall.Appearance = appearance37;
			popupMenuTool7.SharedPropsInternal.Caption = StringTable.GetString(12937);
			popupMenuTool7.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																							   buttonTool7,
																							   buttonTool8,
																							   buttonTool9,
																							   buttonTool10,
																							   buttonTool11});
			buttonTool12.SharedPropsInternal.Caption = StringTable.GetString(11987);
			buttonTool13.SharedPropsInternal.Caption = StringTable.GetString(12014);
			buttonTool14.SharedPropsInternal.Caption = StringTable.GetString(12031);
			buttonTool15.SharedPropsInternal.Caption = StringTable.GetString(12060);
			buttonTool16.SharedPropsInternal.Caption = StringTable.GetString(12111);
			appearance38.Image = resources.GetObject(StringTable.GetString(12954));
			popupMenuTool8.SharedPropsInternal.AppearancesLarge.Appearance = appearance38;
			appearance39.Image = resources.GetObject(StringTable.GetString(12991));
			popupMenuTool8.SharedPropsInternal.AppearancesSmall.Appearance = appearance39;
			popupMenuTool8.SharedPropsInternal.Caption = StringTable.GetString(13028);
			popupMenuTool8.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																							   buttonTool17,
																							   buttonTool18});
			buttonTool19.SharedPropsInternal.Caption = StringTable.GetString(13057);
			buttonTool20.SharedPropsInternal.Caption = StringTable.GetString(13084);
			buttonTool21.SharedPropsInternal.Caption = StringTable.GetString(13109);
			buttonTool21.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
			popupMenuTool9.SharedPropsInternal.Caption = StringTable.GetString(13130);
			popupMenuTool9.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																							   buttonTool22,
																							   buttonTool23,
																							   buttonTool24});
			buttonTool25.SharedPropsInternal.Caption = StringTable.GetString(13155);
			buttonTool26.SharedPropsInternal.Caption = StringTable.GetString(13260);
			buttonTool27.SharedPropsInternal.Caption = StringTable.GetString(13347);
			buttonTool28.SharedPropsInternal.Caption = StringTable.GetString(13487);
			buttonTool28.SharedPropsInternal.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageOnlyOnToolbars;
			this.ultraToolbarsManager1.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
																										   popupMenuTool3,
																										   buttonTool5,
																										   buttonTool6,
																										   popupMenuTool6,
																										   stateButtonTool4,
																										   stateButtonTool5,
																										   stateButtonTool6,
																										   popupMenuTool7,
																										   buttonTool12,
																										   buttonTool13,
																										   buttonTool14,
																										   buttonTool15,
																										   buttonTool16,
																										   popupMenuTool8,
																										   buttonTool19,
																										   buttonTool20,
																										   buttonTool21,
																										   popupMenuTool9,
																										   buttonTool25,
																										   buttonTool26,
																										   buttonTool27,
																										   buttonTool28});
			this.ultraToolbarsManager1.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.ultraToolbarsManager1_ToolClick);
			// 
			// udmRight
			// 
			this.udmRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.udmRight.BackColor = System.Drawing.SystemColors.Control;
			this.udmRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this.udmRight.ForeColor = System.Drawing.SystemColors.ControlText;
			this.udmRight.Location = new System.Drawing.Point(632, 26);
			this.udmRight.Name = StringTable.GetString(13530);
			this.udmRight.Size = new System.Drawing.Size(0, 427);
			this.udmRight.ToolbarsManager = this.ultraToolbarsManager1;
			// 
			// udmLeft
			// 
			this.udmLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.udmLeft.BackColor = System.Drawing.SystemColors.Control;
			this.udmLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this.udmLeft.ForeColor = System.Drawing.SystemColors.ControlText;
			this.udmLeft.Location = new System.Drawing.Point(0, 0);
			this.udmLeft.Name = StringTable.GetString(13589);
			this.udmLeft.Size = new System.Drawing.Size(632, 26);
			this.udmLeft.ToolbarsManager = this.ultraToolbarsManager1;
			// 
			// udmBottom
			// 
			this.udmBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this.udmBottom.BackColor = System.Drawing.SystemColors.Control;
			this.udmBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this.udmBottom.ForeColor = System.Drawing.SystemColors.ControlText;
			this.udmBottom.Location = new System.Drawing.Point(0, 453);
			this.udmBottom.Name = StringTable.GetString(13644);
			this.udmBottom.Size = new System.Drawing.Size(632, 0);
			this.udmBottom.ToolbarsManager = this.ultraToolbarsManager1;
			// 
			// Map
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(632, 453);
			this.Controls.Add(this.pnlMain);
			this.Controls.Add(this.udmMain);
			this.Controls.Add(this.udmRight);
			this.Controls.Add(this.udmBottom);
			this.Controls.Add(this.udmLeft);
			this.Name = StringTable.GetString(13705);
			this.Text = StringTable.GetString(13712);
			this.Closing += new System.ComponentModel.CancelEventHandler(this.Map_Closing);
			this.Load += new System.EventHandler(this.Map_Load);
			this.SizeChanged += new System.EventHandler(this.Map_SizeChanged);
			this.pnlMain.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.grdRight)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.grdLeft)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ultraToolbarsManager1)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion
		#region Main form handling
		/// <summary>
		/// Runs on every size change, so the two grids always split the panel between them.
		/// </summary>
		private void Map_SizeChanged(object sender, System.EventArgs e)
		{
			int Half;
			// Sizes come from the panel's display rectangle, so both grids fill its full height.
			System.Drawing.Rectangle temp = pnlMain.DisplayRectangle;
			Half = temp.Width / 2;
			int Height = pnlMain.DisplayRectangle.Height;
			
			// Layout is suspended on both grids while their bounds change together.
			grdRight.SuspendLayout();
			grdLeft.SuspendLayout();

			// Each grid gets half the panel width minus a 15-pixel gap. For example, a 632-pixel
			// panel gives Half 316, so the right grid spans 0 to 301 and the left grid starts at
			// 331.
			grdRight.Bounds = new System.Drawing.Rectangle(0,0,Half-15,Height);
			grdLeft.Bounds = new System.Drawing.Rectangle(Half+15,0,Half-15,Height);
			
			grdRight.ResumeLayout();
			grdLeft.ResumeLayout();
		}
		
		private void Map_Load(object sender, System.EventArgs e)
		{
			this.Icon = global::Resources.Icons.QBI16icon;


			// The handler is called directly once, so the grids are placed before the first resize
			// event arrives.
			Map_SizeChanged(null,null);
			// Lists the view held in retailtype, which is clients on the first load.
			RefreshListData();
					
		}

		private void Map_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
		}
		private void RefreshListData()
		{
			// BeginUpdate stops both grids repainting while their tables are cleared and refilled;
			// EndUpdate at the end redraws them once.
			grdLeft.BeginUpdate();
			grdRight.BeginUpdate();

			// Both tables are emptied and rebuilt from the cached lists on every refresh; the
			// linked flag is recomputed from the current maps each time.
			AyaDT.Rows.Clear();
			QBDT.Rows.Clear();

			// The QuickBooks grid's add row is shown again on every refresh.
			grdLeft.DisplayLayout.Rows.TemplateAddRow.Hidden = false;
			// The part-price tool is hidden here and shown again only in the Part branch, so it
			// stays visible only while parts are listed.
			ultraToolbarsManager1.Tools[StringTable.GetString(11755)].SharedProps.Visible = false;
	
			switch(this.retailtype)
			{
				case RootObjectTypes.Client:
					// Every view fills AyaDT from a Util pick list and QBDT from a Util cache
					// table, applying IsRowWanted to each side with its own linked test.
					foreach(ClientPickList.ClientPickListInfo item in Util.AyaClientList)
					{
						// Inactive local objects are never listed, whatever the filter.
						if(!item.Active)
							continue;
						// Local rows are tested for a map by Guid alone, with no object type.
						bool linked = Util.QBI.Maps.Contains(item.ID);
						if(!this.IsRowWanted(linked))
							continue;
						AyaDT.Rows.Add(new object[] {item.ID,item.Name,linked});
					}
					//
					//QB data
					//
					foreach(DataRow row in Util.QBClients.Rows)
					{
						// The QuickBooks ID is tested together with the view's object type, unlike
						// the local side, which is tested by Guid alone.
						bool linked = Util.QBI.Maps.Contains(row[StringTable.GetString(8335)].ToString(),RootObjectTypes.Client);
						if(this.IsRowWanted(linked))
						{
							// The name is read from the cache by its own key and stored under
							// QBDT's name column.
							QBDT.Rows.Add(new object[] {row[StringTable.GetString(8335)].ToString(),row[StringTable.GetString(8340)].ToString(),linked});
						}
					}
					break;
				case RootObjectTypes.Vendor:
					foreach(VendorPickList.VendorPickListInfo item in Util.AyaVendorList)
					{
						if(!item.Active)
							continue;
						// Only vendors of the type picked in ShowVendorMap are listed.
						if( item.VendorType != retailvendortype )
							continue;

						bool linked = Util.QBI.Maps.Contains(item.ID);
						if(!this.IsRowWanted(linked))
							continue;
						AyaDT.Rows.Add(new object[] {item.ID,item.Name,linked});
					}
					//
					//QB data
					//
					foreach(DataRow row in Util.QBVendors.Rows)
					{
						bool linked = Util.QBI.Maps.Contains(row[StringTable.GetString(8335)].ToString(),RootObjectTypes.Vendor);
						if(this.IsRowWanted(linked))
						{
							QBDT.Rows.Add(new object[] {row[StringTable.GetString(8335)].ToString(),row[StringTable.GetString(8340)].ToString(),linked});
						}
					}
					break;
				case RootObjectTypes.Rate:
					// Rate imports pass this vendor ID, and it is reset to empty every time rates
					// are listed.
					retailvendorid=Guid.Empty;
					// Only rates of the type picked by the rate tools are listed.
					foreach(RatePickList.RatePickListInfo item in Util.AyaRateList)
					{
						if(!item.Active)
							continue;
						if(item.RateType != this.retailratetype )
							continue;
						bool linked = Util.QBI.Maps.Contains(item.ID);
						if(!this.IsRowWanted(linked))
							continue;
						AyaDT.Rows.Add(new object[] {item.ID,item.Name,linked});
					}
					//
					//QB data
					//
					foreach(DataRow row in Util.QBItems.Rows)
					{
						// The type column must hold a Util.qbitemtype value, or this unboxing cast
						// throws.
						Util.qbitemtype type=(Util.qbitemtype)row[StringTable.GetString(13737)];
						// Only Service and OtherCharge items can be rates; parts below take
						// InventoryPart, NonInventory and Assembly, so one QuickBooks item never
						// appears in both views.
						if(type == Util.qbitemtype.Service || type==Util.qbitemtype.OtherCharge)
						{
							bool linked = Util.QBI.Maps.Contains(row[StringTable.GetString(8335)].ToString(),RootObjectTypes.Rate);
							if(this.IsRowWanted(linked))
							{
								QBDT.Rows.Add(new object[] {row[StringTable.GetString(8335)].ToString(),row[StringTable.GetString(8340)].ToString(),linked});
							}
						}
					}
					break;
				case RootObjectTypes.Part:
					// Parts list every active part, whatever its vendor.
					ultraToolbarsManager1.Tools[StringTable.GetString(11755)].SharedProps.Visible = true;
					foreach(GARRATO.GarroNex.BLL.PartPickList.PartPickListInfo item in Util.AyaPartList)
					{
						if(!item.Active)
							continue;

						bool linked = Util.QBI.Maps.Contains(item.ID);
						if(!this.IsRowWanted(linked))
							continue;
						// Parts are named with the global default display format, the same one
						// GetAyaName uses.
						AyaDT.Rows.Add(new object[] {item.ID,item.DisplayName(Util.GlobalSettings.DefaultPartDisplayFormat),linked});
					}
					//
					//QB data
					//
					foreach(DataRow row in Util.QBItems.Rows)
					{
						Util.qbitemtype type=(Util.qbitemtype)row[StringTable.GetString(13737)];
						if(type == Util.qbitemtype.Inventory || type == Util.qbitemtype.NonInventory || type == Util.qbitemtype.Assembly)
						{
							bool linked = Util.QBI.Maps.Contains(row[StringTable.GetString(8335)].ToString(),RootObjectTypes.Part);
							if(this.IsRowWanted(linked))
							{
								QBDT.Rows.Add(new object[] {row[StringTable.GetString(8335)].ToString(),row[StringTable.GetString(8340)].ToString(),linked});
							}
						}
					}
					break;
			}			
			
			grdLeft.EndUpdate();
			grdRight.EndUpdate();

		}
		private bool IsRowWanted(bool Linked)
		{
			// For example, with the Unlinked filter a linked row gives false and is skipped, while
			// an unlinked row gives true.
			switch(this.contentfilter)
			{
				case LinkFilter.All:
					return true;
				case LinkFilter.Linked:
					return Linked;
				case LinkFilter.Unlinked:
					return !Linked;
			}
			// Any unrecognised filter value shows every row.
			return true;
		}
		#endregion
		#region Events

		#region events for the grids

		private void grdRight_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
		{
			// The linked column must hold a bool on every row; a null here would make the unboxing
			// cast throw.
			bool r = (bool)e.Row.Cells[StringTable.GetString(9831)].Value;
			// Linked rows get the link icon on their name cell.
			if(r)
				e.Row.Cells[StringTable.GetString(1186)].Appearance.Image = global::Resources.Icons.Link24;
		}

		private void grdLeft_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
		{
			// Same rule as the right grid: the linked flag must be a bool, and linked rows get the
			// link icon.
			if((bool)e.Row.Cells[StringTable.GetString(9831)].Value)
				e.Row.Cells[StringTable.GetString(1186)].Appearance.Image = global::Resources.Icons.Link24;
		}

		#endregion
		#region Handling events for all the  toolbars
		private void ultraToolbarsManager1_ToolClick(object sender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs e)
		{
			// The tool key decides the action, and each key is compared with a StringTable string.
			string key = ((Infragistics.Win.UltraWinToolbars.ToolEventArgs)e).Tool.Key;
			if(key == null)
				return;

			if(key == StringTable.GetString(11913))
			{
				// Each filter or view tool returns early when that filter or view is already
				// showing, so the lists are not rebuilt for nothing.
				if(this.contentfilter==LinkFilter.Linked)
					return;
				this.contentfilter=LinkFilter.Linked;
				// Changing the filter keeps the current view and only rebuilds the lists.
				RefreshListData();
			}
			else if(key == StringTable.GetString(11948))
			{
				if(this.contentfilter==LinkFilter.Unlinked)
					return;
				this.contentfilter=LinkFilter.Unlinked;
				RefreshListData();
			}
			else if(key == StringTable.GetString(11856))
			{
				if(this.contentfilter==LinkFilter.All)
					return;
				this.contentfilter=LinkFilter.All;
				RefreshListData();
			}
			else if(key == StringTable.GetString(11788))
			{
				if(this.retailtype==RootObjectTypes.Client)
					return;
				this.retailtype=RootObjectTypes.Client;
				// The window title changes with the view so the user can tell which kind of object
				// is listed.
				this.Text=StringTable.GetString(13746);
				RefreshListData();
			}
			else if(key == StringTable.GetString(12132))
			{
				// Rates need both the object type and the rate type to match before the click is
				// ignored, because service and travel rates share one object type.
				if(this.retailtype==RootObjectTypes.Rate && this.retailratetype==RateTypes.Service)
					return;
				this.retailtype=RootObjectTypes.Rate;
				this.retailratetype=RateTypes.Service;
				this.Text=StringTable.GetString(13791);
				RefreshListData();
			}
			else if(key == StringTable.GetString(12157))
			{
				if(this.retailtype==RootObjectTypes.Rate && this.retailratetype==RateTypes.Travel)
					return;
				this.retailtype=RootObjectTypes.Rate;
				this.retailratetype=RateTypes.Travel;
				this.Text=StringTable.GetString(13848);
				RefreshListData();
			}
			else if(key == StringTable.GetString(11830))
			{
				if(this.retailtype==RootObjectTypes.Part)
					return;
				this.retailtype=RootObjectTypes.Part;
				this.Text=StringTable.GetString(13903);
				RefreshListData();
				// The warning appears after the part list loads whenever no vendor has been linked
				// yet.
				if(!Util.QBI.Maps.ContainsType(RootObjectTypes.Vendor))
					System.Windows.Forms.MessageBox.Show(StringTable.GetString(13944),StringTable.GetString(14538));
			}
			else if(key == StringTable.GetString(11987))
				ShowVendorMap(VendorTypes.Manufacturer,StringTable.GetString(14603));
			else if(key == StringTable.GetString(12014))
				ShowVendorMap(VendorTypes.SubContractor,StringTable.GetString(14660));
			else if(key == StringTable.GetString(12031))
				ShowVendorMap(VendorTypes.ThirdPartyRepair,StringTable.GetString(14707));
			else if(key == StringTable.GetString(12060))
				ShowVendorMap(VendorTypes.Shipper,StringTable.GetString(14768));
			else if(key == StringTable.GetString(12111))
				ShowVendorMap(VendorTypes.Wholesaler,StringTable.GetString(14851));
			else if(key == StringTable.GetString(11736))
			{
				// On success this method has already saved and refreshed; the second refresh here
				// also covers the path where it failed and only logged the error.
				CreateNewAyaObjectsInQuickBooks();
				RefreshListData();
			}
			else if(key == StringTable.GetString(11755))
			{
				// UpdatePartPrices may close this form with Abort, so nothing runs after it here.
				UpdatePartPrices();
			}
		}
		#endregion
		private void grdLeft_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{			
			// Only do stuff if the left mouse button is used
			if(e.Button != System.Windows.Forms.MouseButtons.Left )
				return;

			System.Drawing.Point mousePoint = new System.Drawing.Point(e.X,e.Y);
			// Mouse event coordinates are already client coordinates, so this hit test needs no
			// conversion, unlike GetRowFromPoint.
			UIElement gridElement = this.grdLeft.DisplayLayout.UIElement.ElementFromPoint(mousePoint);
			if(gridElement != null)
			{
				System.Type type = gridElement.GetContext().GetType();
				// The context type is compared exactly, so only an element whose own context is a
				// row sets the flag.
				if (type == typeof(Infragistics.Win.UltraWinGrid.UltraGridRow))
				{
					// isRow is set only when the press lands on a row, and MouseUp clears it;
					// MouseMove starts a drag only while it is set, so dragging from headers or
					// scrollbars does nothing.
					isRow = true;
				}
			}
		}
		private void grdRight_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if(e.Button != System.Windows.Forms.MouseButtons.Left )
				return;

			System.Drawing.Point mousePoint = new System.Drawing.Point(e.X,e.Y);
			// Same row test as grdLeft_MouseDown, for the local grid.
			UIElement treeViewElement = this.grdRight.DisplayLayout.UIElement.ElementFromPoint(mousePoint);
			if(treeViewElement != null)
			{
				System.Type type = treeViewElement.GetContext().GetType();
				if (type == typeof(Infragistics.Win.UltraWinGrid.UltraGridRow))
				{
					isRow = true;
				}
			}
					
		}
		#region Drag and Drop for the grids
		private void grdRight_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if(e.Button == System.Windows.Forms.MouseButtons.Left && this.isRow)
			{
				// The fixed add row is never dragged, because it is the drop target for import and
				// export.
				if(this.grdRight.Selected.Rows.Count >0  && !this.grdRight.Selected.Rows[0].IsAddRow)
				{
					// false because the local grid's ID cells hold Guids.
					GridRowMoveData gridrows = new GridRowMoveData(this.grdRight,false);
					// DoDragDrop does not return until the drop ends or is cancelled, and only the
					// Link effect is offered.
					this.grdRight.DoDragDrop(gridrows, DragDropEffects.Link);
				}
				
			}
		}

		private void grdRight_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			// Only this form's row payload is accepted; any other data gets no effect and cannot
			// be dropped.
			if (e.Data.GetDataPresent(typeof(GridRowMoveData)) )
			{
				e.Effect = System.Windows.Forms.DragDropEffects.Link;
				return;
			}
			e.Effect = System.Windows.Forms.DragDropEffects.None;
		}

		/// <summary>
		/// Handles QuickBooks rows dropped on the local grid: on the add row they are imported as
		/// new local objects, and on a local row the single dragged record is linked to it.
		/// </summary>
		private void grdRight_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			// DragEnter grants Link only for GridRowMoveData, so this check filters out foreign
			// drag data.
			if(e.Effect == System.Windows.Forms.DragDropEffects.Link)
			{
				// The payload is read back by type, matching what DragEnter tested for.
				GridRowMoveData storedRows = (GridRowMoveData)e.Data.GetData(typeof(GridRowMoveData));
				
				//don't drag and drop on the same grid
				if(this.grdRight.Equals(storedRows.Source) )
					return;
				
				// The row under the drop point decides the action; a drop where no row is found
				// does nothing.
				UltraGridRow dd =  GetRowFromPoint(this.grdRight, e); 
				if(dd==null)
					return;

				if(dd.IsTemplateAddRow)
				{
					if(System.Windows.Forms.MessageBox.Show(StringTable.GetString(14932),StringTable.GetString(15090),System.Windows.Forms.MessageBoxButtons.YesNo,System.Windows.Forms.MessageBoxIcon.Question)==System.Windows.Forms.DialogResult.No)
						return;
					
					// After an import the cached Aya list for the current type is reloaded, so the
					// new objects show up when the lists are refreshed.
					ImportQBObjects(storedRows);
					switch(this.retailtype)
					{
						case RootObjectTypes.Client:
							Util.PopulateAyaClientList();
							break;
						case RootObjectTypes.Vendor:
							Util.PopulateAyaVendorList();
							break;
						case RootObjectTypes.Rate:
							Util.PopulateAyaRateList();
							break;
						case RootObjectTypes.Part:
							Util.PopulateAyaPartList();
							break;
					}
					RefreshListData();
					return;

				}

				// A local object holds one link, so linking several QuickBooks records to it at
				// once is refused with a message.
				if((storedRows.Rows.Count>1))			
				{											
					System.Windows.Forms.MessageBox.Show(StringTable.GetString(15141),StringTable.GetString(15295), MessageBoxButtons.OK, MessageBoxIcon.Information);
					return;
				}
				// Only a single dragged QuickBooks row reaches this point, because larger
				// selections were rejected above; the cast holds because the left grid always
				// builds its drag data with IsQBData set to true.
				QBNameID obj =(QBNameID)storedRows.Rows[0];
				// The user confirms the link, with both names in the message, before anything
				// changes.
				if(System.Windows.Forms.MessageBox.Show(StringTable.GetString(15322) + obj.Name 
					+ StringTable.GetString(15379) + dd.Cells[StringTable.GetString(1186)].Value.ToString() + StringTable.GetString(15430),StringTable.GetString(15465),System.Windows.Forms.MessageBoxButtons.YesNo,System.Windows.Forms.MessageBoxIcon.Question)==System.Windows.Forms.DialogResult.No)
					return;

				// The ID cell of AyaDT is typed Guid, so the unboxing cast holds for data rows.
				Guid ayaguid = (Guid)dd.Cells[StringTable.GetString(8335)].Value;

				GARRATO.GarroNex.BLL.IntegrationMap map=null;

				// An Aya object holds at most one link here: an existing map for this ID is
				// pointed at the new QuickBooks ID instead of a second map being added.
				if(Util.QBI.Maps.Contains(ayaguid))
				{
					// Only the foreign ID, name and sync time are rewritten; the stored object
					// type is kept.
					map = Util.QBI.Maps[ayaguid];
					map.ForeignID=obj.ID;
					map.Name=obj.Name;
					map.LastSync = System.DateTime.Now;
				}
				else
				{
					// A new map is added through Util.QBI's map collection and filled from the
					// dropped record and the current view type.
					map = Util.QBI.Maps.Add(Util.QBI);
					map.RootObjectID=ayaguid;
					map.RootObjectType=this.retailtype;
					map.ForeignID=obj.ID;
					map.Name=obj.Name;
					map.LastSync = System.DateTime.Now;
				}
				// Save returns a new object, so Util.QBI must be replaced with the result; code
				// that kept the old reference would go on editing a stale copy.
				Util.QBI = (GARRATO.GarroNex.BLL.Integration)((CSLA.BusinessBase)Util.QBI).Save();
				RefreshListData();
				return;
			}
		}

		/// <summary>
		/// Opens the details dialog for a local row's name button, showing the linked QuickBooks
		/// name, or a StringTable text when the row is unlinked.
		/// </summary>
		private void grdRight_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
		{
			AyaMapDetails mapdetails = new AyaMapDetails();
			// The clicked cell is the name cell, so its value is the object's description.
			mapdetails.ObjectDescription = e.Cell.Value.ToString();
			mapdetails.IsLinked = (bool)e.Cell.Row.Cells[StringTable.GetString(9831)].Value;
			// The linked state is kept before the dialog opens so it can be compared with what the
			// dialog returns.
			bool IsRowLinked = mapdetails.IsLinked;
			GARRATO.GarroNex.BLL.IntegrationMap map=null;

			if(IsRowLinked)
			{
				// The maps are keyed by Aya ID; this lookup runs only for rows flagged as linked,
				// so the map should exist.
				map = Util.QBI.Maps[(System.Guid)e.Cell.Row.Cells[StringTable.GetString(8335)].Value];
				mapdetails.LinkedToDescription = map.Name;
			}
			else
			{
				mapdetails.LinkedToDescription=StringTable.GetString(15510);
			}
			// Any result but OK leaves the link as it was.
			System.Windows.Forms.DialogResult r = mapdetails.ShowDialog();
			if(r!= System.Windows.Forms.DialogResult.OK)		
				return;
			// Only unlinking is acted on; OK without a change saves nothing.
			if(mapdetails.IsLinked != true && IsRowLinked)
			{
				// The map found before the dialog is the one removed, and the integration is then
				// saved and replaced as after every change.
				Util.QBI.Maps.Remove(map);
				Util.QBI = (GARRATO.GarroNex.BLL.Integration)((CSLA.BusinessBase)Util.QBI).Save();
				RefreshListData();
			}
		}
		#endregion
		#region Drag and Drop for the grids
		private void grdLeft_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if(e.Button == System.Windows.Forms.MouseButtons.Left && this.isRow)
			{
				if(this.grdLeft.Selected.Rows.Count >0 && !this.grdLeft.Selected.Rows[0].IsAddRow)
				{
					// true because this grid holds QuickBooks rows whose IDs are strings.
					GridRowMoveData gridrows = new GridRowMoveData(this.grdLeft,true);
					this.grdLeft.DoDragDrop(gridrows, DragDropEffects.Link);
				}
			}
		}

		private void grdLeft_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			
            if (e.Data.GetDataPresent(typeof(GridRowMoveData)) )
			{
				e.Effect = System.Windows.Forms.DragDropEffects.Link;
				return;
			}
			e.Effect = System.Windows.Forms.DragDropEffects.None;
		}

		/// <summary>
		/// Handles local rows dropped on the QuickBooks grid: on the add row they are exported, and
		/// on a QuickBooks row each dragged object is linked to that record after one confirmation
		/// for the whole batch.
		/// </summary>
		private void grdLeft_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			if(e.Effect == System.Windows.Forms.DragDropEffects.Link)
			{
				GridRowMoveData storedRows = (GridRowMoveData)e.Data.GetData(typeof(GridRowMoveData));
				
				//don't drag and drop on the same grid
				if(this.grdLeft.Equals(storedRows.Source) )
					return;
				
				UltraGridRow dd =  GetRowFromPoint(this.grdLeft, e); 
				if(dd==null)
					return;

				if(dd.IsTemplateAddRow)
				{
					// Nothing is exported unless the user answers Yes.
					if(System.Windows.Forms.MessageBox.Show(StringTable.GetString(15531), StringTable.GetString(15689), System.Windows.Forms.MessageBoxButtons.YesNo,System.Windows.Forms.MessageBoxIcon.Question)==System.Windows.Forms.DialogResult.No)
						return;
					
					// ExportAyaObjects may stop early when its accounts dialog is cancelled; the
					// lists are rebuilt either way.
					ExportAyaObjects(storedRows);
					RefreshListData();
					return;

				}

				LinkAyaObjectToQBConfirm lt = new LinkAyaObjectToQBConfirm();
                // The confirmation dialog gets the target name and a one-column table of the
                // dragged names to show.
                lt.ToLabel = StringTable.GetString(15734) + dd.Cells[StringTable.GetString(1186)].Value.ToString();
				//setup data table to hold row data
				System.Data.DataTable q = new System.Data.DataTable();
				q.Columns.Add(StringTable.GetString(1186),typeof(string));
				foreach(System.Object obj in storedRows.Rows)
				{
					// The cast holds because the right grid builds its payload with IsQBData
					// false.
					q.Rows.Add(new object[] {((AyaNameID)obj).Name});
				}
				lt.DTRows = q;	
				// Cancelling the confirmation leaves every map untouched.
				System.Windows.Forms.DialogResult r = lt.ShowDialog();
				if(r!= System.Windows.Forms.DialogResult.OK)
				
					return;

					
				// The QuickBooks ID and name are read once and reused for every dragged row.
				string id = dd.Cells[StringTable.GetString(8335)].Value.ToString();
				string name = dd.Cells[StringTable.GetString(1186)].Value.ToString();
				
				foreach(System.Object obj in storedRows.Rows)
				{
					GARRATO.GarroNex.BLL.IntegrationMap map=null;
										
					// Several Aya rows may link to the same QuickBooks record, but each Aya object
					// keeps only one map; a row already linked to this same ID is skipped without
					// asking.
					if(Util.QBI.Maps.Contains(((AyaNameID)obj).ID))
					{
						map = Util.QBI.Maps[((AyaNameID)obj).ID];
						// For example, if three rows are dragged and one already links to this
						// record, one links elsewhere and one is unlinked, then the first is
						// skipped, the second asks before relinking and the third gets a new map.
						if(map.ForeignID==id)
							continue;
						
						//if already linked, ask before overwriting the link
						if(System.Windows.Forms.MessageBox.Show(StringTable.GetString(15781) 
							+ ((AyaNameID)obj).Name + StringTable.GetString(15814) + map.Name + 
							StringTable.GetString(15899) + name +
							StringTable.GetString(10537),StringTable.GetString(16033),
							System.Windows.Forms.MessageBoxButtons.YesNo,System.Windows.Forms.MessageBoxIcon.Question)==System.Windows.Forms.DialogResult.No)
						{
							continue;
						}
						else
						{
							map.ForeignID=id;
							// The map name comes from the same cell as name, so it matches the
							// value used for new maps.
							map.Name=((object)dd.Cells[StringTable.GetString(1186)].Value).ToString();
							map.LastSync = System.DateTime.Now;
						}
					}
					else
					{
						// New maps take the object type of the current view.
						map = Util.QBI.Maps.Add(Util.QBI);
						map.RootObjectID=((AyaNameID)obj).ID;
						map.RootObjectType=this.retailtype;
						map.ForeignID=id;
						map.Name=name;
						map.LastSync = System.DateTime.Now;
					}
				}

				// The whole batch is saved once after the loop, so declining the overwrite prompt
				// for one row does not undo links already changed for the other rows.
				Util.QBI = (GARRATO.GarroNex.BLL.Integration)((CSLA.BusinessBase)Util.QBI).Save();
				
				RefreshListData();
				return;
			}
		}

		/// <summary>
		/// Opens the details dialog for a QuickBooks row's name button, listing every local object
		/// of the current type that is mapped to that record; maps for rows the user unlinks are
		/// removed.
		/// </summary>
		private void grdLeft_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
		{
			QBMapDetails qbmapdetails = new QBMapDetails();
			string id = e.Cell.Row.Cells[StringTable.GetString(8335)].Value.ToString();
			// The dialog label carries the QuickBooks record's name.
			qbmapdetails.ToLabel=StringTable.GetString(16058) + e.Cell.Row.Cells[StringTable.GetString(1186)].Value.ToString();
			System.Data.DataTable dt = new System.Data.DataTable();
			dt.Columns.Add(StringTable.GetString(8335), typeof(Guid));
			dt.Columns.Add(StringTable.GetString(16139),typeof(string));
			dt.Columns.Add(StringTable.GetString(9831), typeof(bool));
			foreach(GARRATO.GarroNex.BLL.IntegrationMap map in Util.QBI.Maps)
			{
				// Maps of other object types are skipped even when their foreign ID matches.
				if(map.RootObjectType != this.retailtype)
					continue;
				if(map.ForeignID != id)
					continue;
				// Every listed row starts as linked because each one comes from an existing map.
				dt.Rows.Add(new object[] {map.RootObjectID,this.GetAyaName(map.RootObjectID),true});
			}
			qbmapdetails.DTRows=dt;
			// Any result but OK discards whatever the dialog changed in dt.
			if(qbmapdetails.ShowDialog() != System.Windows.Forms.DialogResult.OK)
				return;
			bool changemade=false;
			foreach(System.Data.DataRow row in dt.Rows)
			{
				// The dialog clears the bool column for rows the user unlinked; only those rows
				// have their maps removed, and nothing is saved unless at least one was removed.
				if((bool)row[StringTable.GetString(9831)])							
					continue;
				// The key column is typed as Guid when the table is built above, so the cast
				// holds; it is filled only from maps that exist at that moment.
				Util.QBI.Maps.Remove(Util.QBI.Maps[(System.Guid)row[StringTable.GetString(8335)]]);
				changemade=true;
			}
			if(changemade)
			{
				Util.QBI = (GARRATO.GarroNex.BLL.Integration)((CSLA.BusinessBase)Util.QBI).Save();
				RefreshListData();
			}
		}
		#endregion
		#endregion

		#region Misc Util functions
		
		/// <summary>
		/// Drag coordinates are in screen space and must be converted to grid client coordinates
		/// before hit testing. Null is returned when the point is not over a row.
		/// </summary>
		private UltraGridRow GetRowFromPoint(UltraGrid Grid, System.Windows.Forms.DragEventArgs e)
		{
			// get the location in Grid coordinates
			//Note: The x and y coordinates of the mouse location are in screen coordinates. So they
			//are translated into coordinates of the grid
			System.Drawing.Point gridpoint = Grid.PointToClient(
				new System.Drawing.Point(e.X,e.Y));
			Infragistics.Win.UIElement element = Grid.DisplayLayout.UIElement.ElementFromPoint(gridpoint);
			// get the row
			UltraGridRow AyaRow=null;
			if(element!=null)
			{
				// GetContext with a type asks for a row context for the element, and the as-cast
				// leaves null when none is found.
				AyaRow = element.GetContext(typeof(UltraGridRow)) as UltraGridRow; 
			}
			return AyaRow;
		}

		/// <summary>
		/// Finds a display name for a mapped local ID in the cached list for the current view; an
		/// ID missing from the cache gets a fixed StringTable text instead of failing.
		/// </summary>
		private string GetAyaName(Guid RootObjectID)
		{
			switch(this.retailtype)
			{
				case RootObjectTypes.Client:
					if(Util.AyaClientList.Contains(RootObjectID))
						return Util.AyaClientList[RootObjectID].Name;
					else
						return StringTable.GetString(16624);
				case RootObjectTypes.Vendor:
					if(Util.AyaVendorList.Contains(RootObjectID))
						return Util.AyaVendorList[RootObjectID].Name;
					else
						return StringTable.GetString(16624);
				case RootObjectTypes.Rate:
					if(Util.AyaRateList.Contains(RootObjectID))
						return Util.AyaRateList[RootObjectID].Name;
					else
						return StringTable.GetString(16624);
				case RootObjectTypes.Part:
					if(Util.AyaPartList.Contains(RootObjectID))
					{
						GARRATO.GarroNex.BLL.PartPickList.PartPickListInfo part = Util.AyaPartList[RootObjectID];
						return part.DisplayName(Util.GlobalSettings.DefaultPartDisplayFormat);
					}
					else
						return StringTable.GetString(16624);
			}
			// Reached only for a type that none of the cases above covers.
			throw new System.NotSupportedException(StringTable.GetString(16667) + this.retailtype.ToString());

		}
		#endregion

		#region Create functions
		/// <summary>
		/// Links unlinked active local objects of the current view to QuickBooks records whose name
		/// matches; it creates no QuickBooks records. Each view saves its new maps once and the
		/// lists are rebuilt, and any exception is logged and shown through
		/// Util.CrackDisplayAndIntegrationLogException.
		/// </summary>
		private void CreateNewAyaObjectsInQuickBooks()
		{
			Waiting w = new Waiting();
			w.Show();
			// The wait window shows each object's name in Step as its link is made.
			w.Ops=StringTable.GetString(16756);
			try
			{
				string name;
				switch(this.retailtype)
				{
					case RootObjectTypes.Client:
						foreach(ClientPickList.ClientPickListInfo item in Util.AyaClientList)
						{
							if(!item.Active)
								continue;

							// Auto-linking only touches unlinked Aya objects and takes the first
							// QuickBooks row whose name matches exactly and case-sensitively; if
							// several rows share that name, the later ones are ignored.
							if(!Util.QBI.Maps.Contains(item.ID))
							{
								// The inner loop stops at the first matching row, so each local
								// object gets at most one new map.
								foreach(DataRow row in Util.QBClients.Rows)
								{
									name = row[StringTable.GetString(8340)].ToString();
									if( name == item.Name)
									{
										w.Step=item.Name;
										//add reference
										CreateNewReference(item.ID,this.retailtype,row[StringTable.GetString(8335)].ToString(),item.Name);
										break;
									}
								}
							}
						}
						// Links from the whole loop are saved in one call; if an exception is
						// thrown before this line, the maps already added stay in memory unsaved.
						SaveIntegration();
						break;

					case RootObjectTypes.Vendor:
						foreach(VendorPickList.VendorPickListInfo item in Util.AyaVendorList)
						{
							if(!item.Active)
								continue;

							// Vendors of types other than the one shown are left alone.
							if( item.VendorType != retailvendortype)
								continue;

							if(!Util.QBI.Maps.Contains(item.ID))
							{
								foreach(DataRow row in Util.QBVendors.Rows)
								{
									name = row[StringTable.GetString(8340)].ToString();
									if(item.Name==name)
									{
										w.Step=item.Name;
										//add reference
										CreateNewReference(item.ID,this.retailtype,row[StringTable.GetString(8335)].ToString(),item.Name);
										break;
									}
								}
							}
						}
						SaveIntegration();
						break;
					case RootObjectTypes.Rate:
						foreach(RatePickList.RatePickListInfo item in Util.AyaRateList)
						{
							if(!item.Active)
								continue;
							if(item.RateType != this.retailratetype)
								continue;

							if(!Util.QBI.Maps.Contains(item.ID))
							{
								// Every QuickBooks item type is searched here, not only the
								// Service and OtherCharge types shown in the list for rates.
								foreach(DataRow row in Util.QBItems.Rows)
								{
									name = row[StringTable.GetString(8340)].ToString();
									if(item.Name==name)
									{
										w.Step=item.Name;
										//add reference
										CreateNewReference(item.ID,this.retailtype,row[StringTable.GetString(8335)].ToString(),item.Name);
										break;
									}
								}
							}
						}
						SaveIntegration();
						break;

					case RootObjectTypes.Part:
						foreach(GARRATO.GarroNex.BLL.PartPickList.PartPickListInfo item in Util.AyaPartList)
						{
							if(!item.Active)
								continue;
							if(!Util.QBI.Maps.Contains(item.ID))
							{
								// A part matches when the QuickBooks name equals either its name
								// or its part number; for example, a part numbered A-100 links to
								// an item named A-100 even if the part's name differs.
								foreach(DataRow row in Util.QBItems.Rows)
								{
									//compare description and then part number fields
									if(row[StringTable.GetString(8340)].ToString() == item.Name ||
										row[StringTable.GetString(8340)].ToString() == item.PartNumber)
									{
										w.Step=item.Name;
										//add reference
										CreateNewReference(item.ID,this.retailtype,row[StringTable.GetString(8335)].ToString(),item.Name);
										break;
									}
								}
							}
						}
						SaveIntegration();
						break;
				}
				// The wait window is hidden before the refresh so it does not cover the rebuilt
				// lists; finally closes it on both paths.
				w.Visible=false;
				RefreshListData();
			}
			catch(Exception ex)
			{
				w.Visible=false;
				GarroNex.PlugIn.QBI.Util.CrackDisplayAndIntegrationLogException(ex,StringTable.GetString(16815),StringTable.GetString(16428));
			}
			finally
			{
				w.Close();
			}
		}


		/// <summary>
		/// Adds one map to Util.QBI without saving; callers save once after their loop.
		/// </summary>
		private void CreateNewReference(Guid AyaID, RootObjectTypes AyaType, string QBID, string Name)
		{
			GARRATO.GarroNex.BLL.IntegrationMap map = Util.QBI.Maps.Add(Util.QBI);
			map.RootObjectID=AyaID;
			map.RootObjectType=AyaType;
			map.ForeignID=QBID;
			map.Name=Name;
			map.LastSync = System.DateTime.Now;
		}

		/// <summary>
		/// Save returns the saved integration, which replaces Util.QBI as in the drop handlers.
		/// </summary>
		private void SaveIntegration()
		{
			Util.QBI = (GARRATO.GarroNex.BLL.Integration)((CSLA.BusinessBase)Util.QBI).Save();
		}

		/// <summary>
		/// After the user agrees, copies QuickBooks retail and cost onto each active linked part
		/// whose values differ, saving each part on its own. For example, a part with retail 10 and
		/// cost 6 linked to an item with retail 12 and cost 6 is loaded, set to 12 and 6, saved and
		/// counted once.
		/// </summary>
		private void UpdatePartPrices()
		{
			System.Windows.Forms.DialogResult r = System.Windows.Forms.MessageBox.Show(StringTable.GetString(16848),StringTable.GetString(17056),System.Windows.Forms.MessageBoxButtons.YesNo,System.Windows.Forms.MessageBoxIcon.Question);
			// Anything but Yes cancels before any part is read.
			if(r != System.Windows.Forms.DialogResult.Yes)
				return;


			Waiting w = new Waiting();
			w.Show();
			w.Ops=StringTable.GetString(17109);
			// Declared outside the try so finally can report how many parts were saved.
			int updated=0;
			try
			{
				foreach(GARRATO.GarroNex.BLL.PartPickList.PartPickListInfo item in Util.AyaPartList)
				{
					if(!item.Active)
						continue;

					// Unlinked parts are never changed.
					if(Util.QBI.Maps.Contains(item.ID))
					{
						// Rows.Find looks up by the table's primary key, so QBItems must have one
						// set on the ID column; Find returns null when the mapped item no longer
						// exists in the QuickBooks list, and the next line then throws, which ends
						// the whole run through the catch block.
						DataRow row = Util.QBItems.Rows.Find(Util.QBI.Maps[item.ID].ForeignID);
						// Both price columns must hold decimal values, or the unboxing casts throw
						// and end the run.
						decimal retail = (decimal)row[StringTable.GetString(17172)];
						decimal cost = (decimal)row[StringTable.GetString(17183)];
						// A part is changed only when retail or cost differs, so a second run
						// right after the first changes nothing.
						if(item.Retail != retail || item.Cost != cost)
						{
							w.Step=item.Name;
							// The full part is loaded by ID and saved right away, so each change
							// is stored before the next part is checked.
							GARRATO.GarroNex.BLL.Part part = GARRATO.GarroNex.BLL.Part.GetItem(item.ID);
							part.Retail=retail;
							part.Cost=cost;
							((CSLA.BusinessBase)part).Save();
							updated++;
						}
					}
				}
				w.Visible=false;
			}
			catch(Exception ex)
			{
				w.Visible=false;
				GarroNex.PlugIn.QBI.Util.CrackDisplayAndIntegrationLogException(ex,StringTable.GetString(17192),StringTable.GetString(16428));
			}
			finally
			{
				w.Close();
				// This runs in finally, so the count message appears even after an exception;
				// parts saved before the failure are still counted, and any nonzero count closes
				// the form with Abort.
				if(updated==0)
				{
					System.Windows.Forms.MessageBox.Show(StringTable.GetString(17255));
				}
				else
				{
					System.Windows.Forms.MessageBox.Show(updated.ToString() + StringTable.GetString(17310));
					// Closing with Abort after a price update ends this form, so the caller sees a
					// result other than OK and can reload its part data.
					this.DialogResult=System.Windows.Forms.DialogResult.Abort;
					this.Close();
				}
			}
		}

		#endregion
		#region Special modal window behavior
		private void grdLeft_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			// Releasing the button rules out a drag until the next press on a row.
			isRow = false;
		}
		private void grdRight_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			isRow = false;
		}
		#endregion

		/// <summary>
		/// Imports the dragged QuickBooks records as local objects of the current view, with one
		/// Util call per record, each given the shared message list; any collected messages are
		/// shown together in a copyable box. Failures, including an unsupported view, are logged
		/// and shown by the catch.
		/// </summary>
		private void ImportQBObjects(GridRowMoveData QBRows)
		{
			// Refresh repaints the form before the long work starts, and the wait cursor shows
			// while it runs.
			this.Refresh();
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
			System.Collections.ArrayList list = new System.Collections.ArrayList();
			Waiting w = new Waiting();
			w.Show();
			w.Ops=StringTable.GetString(16168);
			try
			{
				switch(this.retailtype)
				{
					case RootObjectTypes.Client:
						// Each dragged row is cast to QBNameID, which holds for payloads built by
						// the QuickBooks grid.
						foreach(QBNameID row in QBRows.Rows)
						{
							w.Step=row.Name;
							Util.ImportQBCustomer(row.ID,list);
						}
						break;
					case RootObjectTypes.Vendor:
						foreach(QBNameID row in QBRows.Rows)
						{
							w.Step=row.Name;
							// Vendor imports take the vendor type currently shown.
							Util.ImportQBVendor(row.ID,this.retailvendortype,list);
						}
						break;
					case RootObjectTypes.Rate:
						foreach(QBNameID row in QBRows.Rows)
						{
							w.Step=row.Name;
							// Rates are always listed with retailvendorid reset to empty, so
							// imports here pass an empty vendor ID.
							Util.ImportQBRate(row.ID,this.retailratetype,this.retailvendorid,list);
						}
						break;
					case RootObjectTypes.Part:
						foreach(QBNameID row in QBRows.Rows)
						{
							w.Step=row.Name;
							Util.ImportQBPart(row.ID,list);
						}
						break;
					default:
						// An unhandled view type throws here and is reported by the catch below.
						throw new System.NotSupportedException(StringTable.GetString(16225) + this.retailtype.ToString());
				}

				//display log
				if(list.Count !=0)
				{
					w.Visible=false;
					System.Text.StringBuilder sb = new System.Text.StringBuilder();

					sb.Append(StringTable.GetString(16304));
					foreach(object item in list)
					{
						sb.Append((string)item);
						sb.Append("\r\n");
					}
					CopyableMessageBox cmb = new CopyableMessageBox(sb.ToString());
					cmb.ShowDialog();
				}
			}
			catch(Exception ex)
			{
				w.Visible=false;
				GarroNex.PlugIn.QBI.Util.CrackDisplayAndIntegrationLogException(ex,StringTable.GetString(16381),StringTable.GetString(16428));
			}
			finally
			{
				w.Close();
			}
		}

		/// <summary>
		/// Exports the dragged local objects of the current view through the Util calls, using the
		/// same message list and display as ImportQBObjects. Rates and parts first show an accounts
		/// dialog that must return OK.
		/// </summary>
		private void ExportAyaObjects(GridRowMoveData AyaRows)
		{
			this.Refresh();
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
			System.Collections.ArrayList list = new System.Collections.ArrayList();
			Waiting w = new Waiting();
			w.Show();
			w.Ops=StringTable.GetString(16435);
			try
			{
				switch(this.retailtype)
				{
					case RootObjectTypes.Client:
						foreach(AyaNameID row in AyaRows.Rows)
						{
							w.Step=row.Name;
							// Each Util call receives the row's Guid and the shared message list.
							Util.ImportAyaClient(row.ID,list);
						}
						break;
					case RootObjectTypes.Vendor:
						foreach(AyaNameID row in AyaRows.Rows)
						{
							w.Step=row.Name;
							Util.ImportAyaVendor(row.ID,list);
						}
						break;
					case RootObjectTypes.Rate:
					{
						SetQBImportServiceRateAccounts setqbimportservicerateaccounts = new SetQBImportServiceRateAccounts();
						// Cancelling the accounts dialog returns before anything is exported;
						// finally still closes the wait window.
						if(setqbimportservicerateaccounts.ShowDialog() != System.Windows.Forms.DialogResult.OK)
						{
							setqbimportservicerateaccounts.Dispose();
							return;
						}
						setqbimportservicerateaccounts.Dispose();

						// The full rate list is loaded once and handed to every export call,
						// instead of being fetched again for each row.
						RatePickList rateall = RatePickList.GetList(false);
						foreach(AyaNameID row in AyaRows.Rows)
						{
							w.Step=row.Name;
							Util.ImportAyaRate(row.ID,rateall,list);
						}
						break;
					}
					case RootObjectTypes.Part:
					{
						SetQBImportInventoryAccounts setqbimportinventoryaccounts = new SetQBImportInventoryAccounts();
						if(setqbimportinventoryaccounts.ShowDialog() != System.Windows.Forms.DialogResult.OK)
						{
							setqbimportinventoryaccounts.Dispose();
							return;
						}
						setqbimportinventoryaccounts.Dispose();

						foreach(AyaNameID row in AyaRows.Rows)
						{
							w.Step=row.Name;
							Util.ImportAyaPart(row.ID,list);
						}
						break;
					}
					default:
						throw new System.NotSupportedException(StringTable.GetString(16486) + this.retailtype.ToString());
				}

				//display log
				if(list.Count !=0)
				{
					w.Visible=false;
					System.Text.StringBuilder sb = new System.Text.StringBuilder();

					sb.Append(StringTable.GetString(16304));
					foreach(object item in list)
					{
						sb.Append((string)item);
						sb.Append("\r\n");
					}
					CopyableMessageBox cmb = new CopyableMessageBox(sb.ToString());
					cmb.ShowDialog();
					cmb.Dispose();
				}
			}
			catch(Exception ex)
			{
				GarroNex.PlugIn.QBI.Util.CrackDisplayAndIntegrationLogException(ex,StringTable.GetString(16571),StringTable.GetString(16428));
			}
			finally
			{
				w.Close();
			}
		}
	
		#region Changed the display of the grids
		/// <summary>
		/// Switches to the view of one vendor type, with the given window title.
		/// </summary>
		private void ShowVendorMap(VendorTypes VendorType, string Title)
		{
			// Choosing the vendor type already shown does nothing; otherwise the filter type and
			// title change together before the lists are rebuilt.
			if(this.retailtype==RootObjectTypes.Vendor && this.retailvendortype==VendorType)
				return;
			this.retailtype=RootObjectTypes.Vendor;
			this.retailvendortype=VendorType;
			this.Text=Title;
			this.RefreshListData();
		}
		#endregion
		
	}
}
