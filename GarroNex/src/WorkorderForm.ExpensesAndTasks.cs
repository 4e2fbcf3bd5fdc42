  using System;
  using System.Drawing;
  using Infragistics.Win;
  using Infragistics.Win.UltraWinGrid;
  using GARRATO.GarroNex.BLL;
  using GARRATO.WinForm.Controls;
  
  namespace GarroNex
  {
  	/// <summary>
  	/// Summary description for WorkorderForm.
  	/// </summary>
  	public partial class WorkorderForm : System.Windows.Forms.Form
  	{
  
  		private void UltraGrid1_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
  		{
        // InitializeLayout can fire again on rebinding; the flag keeps the one-time setup from
        // running twice, and an empty band means the data source is not bound yet, so setup waits.
        if (m_expensesLayoutCompleted || ultraGrid1.DisplayLayout.Bands[0].Columns.Count == 0)			return;
  
        ultraGrid1.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortMulti;
        ultraGrid1.DisplayLayout.Override.AllowAddNew = AllowAddNew.FixedAddRowOnTop;
        ultraGrid1.DisplayLayout.ScrollBounds = ScrollBounds.ScrollToFill;
  
        //Force localized column names --before fetching grid settings so that col layouts are saved under localized names
        Util.GridPreLocalize("WorkorderItemMiscExpenseWOFgrid", this.ultraGrid1.DisplayLayout.Bands[0]);
  
        //Localize cursors
          Util.LocalizeHelperSuckOutKeys(this.Name, ultraGrid1);
  
  				//9-4 Required to not have bugs with indexes
  				Util.FetchGridLayout("WOFExpensesGrid","", ultraGrid1); 
  				
  				// Every column is hidden first so that only the ones named below show, whatever
  				// the fetched layout had.
  				foreach(UltraGridColumn c in this.ultraGrid1.DisplayLayout.Bands[0].Columns)				c.Hidden = true;
  
  				
  				//Bands 0 regular columns
  		ultraGrid1.DisplayLayout.Bands[0].Columns["CreatedDate"].Hidden=false;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["CreatedDate"].Format=Util.GlobalSettings.DefaultDateTimeFormat;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["CreatedDate"].CellAppearance.TextHAlign=HAlign.Right;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["ModifiedDate"].Hidden=false;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["ModifiedDate"].Format=Util.GlobalSettings.DefaultDateTimeFormat;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["ModifiedDate"].CellAppearance.TextHAlign=HAlign.Right;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["OccurredDate"].Hidden=false;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["OccurredDate"].Format=Util.GlobalSettings.DefaultDateTimeFormat;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["OccurredDate"].CellAppearance.TextHAlign=HAlign.Right;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["Amount"].Hidden=false;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["Quantity"].Hidden=false;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["Name"].Hidden=false;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["Name"].MaxLength=255;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["Note"].Hidden=false;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["Note"].CellMultiLine= Infragistics.Win.DefaultableBoolean.True;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["Note"].AutoSizeEdit=Infragistics.Win.DefaultableBoolean.True; //Both the column and the grid itself must have this
  		ultraGrid1.DisplayLayout.Bands[0].Columns["Note"].VertScrollBar=true;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["Note"].MaxLength=255;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["UserID"].Hidden=false;
  		ultraGrid1.DisplayLayout.Bands[0].Columns["ExpenseType"].Hidden=false;
  
  
  		
  				// Runs after the visible columns are chosen, so it follows the pre-localize and
  				// saved-layout steps.
  				Util.LocalizeGrid(ultraGrid1);
  				
  								
  
  
  				//Value lists for columns
  
  
  				//Column drop down list DATA SETUP
  				//____________________________________-
  
  				//Tech
  				ultraGrid1.DisplayLayout.ValueLists.Clear();
  				// The value list is detached before the new one is built, after ValueLists.Clear
  				// has emptied the layout's collection.
  				ultraGrid1.DisplayLayout.Bands[0].Columns["UserID"].ValueList=null;	//forget it's there to clear it
  				// Guid.Empty is listed first as the "no selection" entry, so a row with no tech
  				// assigned still matches an item in the validating drop-down.
  				ValueList uvlist1 = new ValueList();						uvlist1.ValueListItems.Add(System.Guid.Empty, Util.NoSelectionString); 
  				foreach(UserListScheduleable.UserListScheduleableInfo mlinfo in usercache)
  				{
  					//If user is inactive then don't show unless , user is inactive AND its the user assigned to the item
  					if(false == mlinfo.Active)
  					{
  						// Inactive users are left out of the pick list here; the loop below adds
  						// back only those already in use.
  						continue;		//just skip it for right now
  					}
  
  					uvlist1.ValueListItems.Add(mlinfo.ID, mlinfo.Name(Util.GlobalSettings.DefaultScheduleableUserNameDisplayFormat));
  				}
  				uvlist1.SortStyle = ValueListSortStyle.Ascending;
  
  				foreach(WorkorderItem wochecki in workorder.WorkorderItems)
  				{
  					foreach(WorkorderItemMiscExpense wourow in wochecki.Expenses)
  					{
  						// An inactive user skipped above who is still assigned to an expense row on
  						// any item gets added back in gray, so that row shows a name rather than
  						// failing DropDownValidate. The search covers expense rows across every item
  						// of the workorder.
  						ValueListItem oh = uvlist1.FindByDataValue(wourow.UserID);
  						if(oh == null)
  						{
  							//ok then sac for original one in loop below and label as disabled 
  							foreach(UserListScheduleable.UserListScheduleableInfo mlinfo in usercache)
  							{
  								// The cache may hold no entry for the ID, in which case nothing is
  								// added and the cell has no matching list item.
  								if(mlinfo.ID == wourow.UserID)
  								{
  									ValueListItem g = uvlist1.ValueListItems.Add(mlinfo.ID, mlinfo.Name(Util.GlobalSettings.DefaultScheduleableUserNameDisplayFormat));
  									g.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
  								}
  							}
  
  						}
  					}
  				}
  
  				// DropDownValidate rejects typed text that matches no list item, so the list must
  				// hold every ID that rows may carry.
  				ultraGrid1.DisplayLayout.Bands[0].Columns["UserID"].ValueList=uvlist1;
  				ultraGrid1.DisplayLayout.Bands[0].Columns["UserID"].Style = ColumnStyle.DropDownValidate; 
  				ultraGrid1.DisplayLayout.Bands[0].Columns["UserID"].AutoCompleteMode= AutoCompleteMode.Suggest;
  
  
  
  
  				//ExpenseType
  				ultraGrid1.DisplayLayout.Bands[0].Columns["ExpenseType"].ValueList=null;	//forget it's there to clear it
  				ValueList uvlistMT = new ValueList();
  					uvlistMT.ValueListItems.Add(System.Guid.Empty, Util.NoSelectionString);
  					foreach( TaxCodeList.TaxCodeListInfo itemchk in taxcodecache)
  					{
  						//If inactive then show it since it's in use anyway (un-highlighted)
  						ValueListItem v = uvlistMT.ValueListItems.Add(itemchk.ID, itemchk.Name);
  						// Unlike the tech list, inactive tax codes are always listed, only drawn
  						// in gray, so existing expenses keep a matching value.
  						if(false == itemchk.Active)				v.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
  					}
  					uvlistMT.SortStyle = ValueListSortStyle.Ascending;
  
  
  				ultraGrid1.DisplayLayout.Bands[0].Columns["ExpenseType"].ValueList=uvlistMT;
  				ultraGrid1.DisplayLayout.Bands[0].Columns["ExpenseType"].Style = ColumnStyle.DropDownValidate; 
  				ultraGrid1.DisplayLayout.Bands[0].Columns["ExpenseType"].AutoCompleteMode= AutoCompleteMode.Suggest;
  
  
  
  				//Column drop down list DATA SETUP ENDS
  				//_________________________________________________
  
  								
  				Util.SetTextColumnsNullable(ultraGrid1);
  
  				// The first and third arguments are negated, so they are true when editing or
  				// deleting expense rows is not allowed.
  				Util.SetAccessOnGrid(!workorder.IsWorkorderItemChildEditable(RootObjectTypes.WorkorderItemMiscExpense),ultraGrid1,!workorder.IsWorkorderItemChildDeletable(RootObjectTypes.WorkorderItemMiscExpense) );
  
  
  
          //8-1 CSLA 2 caused not-so-big-but-just-ugly bug: had to add this line otherwise upon creating a new expense row the error glyphs would remain the same until edited
  				m_expensesLayoutCompleted=true;
  		}
  
  		private void ultraGrid1_BeforeRowInsert(object sender, Infragistics.Win.UltraWinGrid.BeforeRowInsertEventArgs e)
  		{
  		  // On a closed or service-completed workorder the grid's own insert goes ahead without a
  		  // call to Expenses.Add.
  		  if(workorder.Closed)			return;
                  if(workorder.ServiceCompleted)          return;
  	  			// The grid's own add is cancelled and the row is created through the business
  	  			// collection, which then supplies the grid's row.
  	  			e.Cancel=true;	//Prevent grid default behavior that screws up when using business rules, because CSLA insists on managing the rows.
  	  			WorkorderItemMiscExpense test = currentWorkorderItem.Expenses.Add(currentWorkorderItem );
  				
  	  			m_ChangesMade=true;
  		}
  
  		private void txtOverall_TextChanged(object sender, System.EventArgs e)
  		{
  			m_ChangesMade = true;			
  		}
  
  		private void ultraGrid1_ClickCell(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
  		{
  		}
  
  		private void ultraGrid3_EditorResizing(object sender, Infragistics.Win.UltraWinGrid.CancelableAutoSizeEditEventArgs e)
  		{
          // The in-cell editor is sized to the panel, less 5 in width and 20 in height; with a 400
          // by 300 panel it opens at 395 by 280 and cannot grow past that.
          e.StartWidth = panelExpenses.Width - 5;
          e.StartHeight=panelExpenses.Height - 20; 
  
          //Added 10.4.2.320 and -20 before: without setting maxheight the grid moves around Oct 2009 on entry to there
          e.MaxHeight=panelExpenses.Height - 20;   
          e.MaxWidth=panelExpenses.Width - 5;
  		}
  
  		private void ultraGrid1_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
  		{
  			Util.GridShowBrokenRulesErrorIcons(e);					//April 5 12:59 upon adding rule to set a generic language error string for all rows it stopped working and this fixed it
  		}
  
  		private void ultraGrid1_MouseDown(object sender, Infragistics.Win.UIElementEventArgs e)
  		{
  		    Util.GridShowBrokenRulesToolTip (e, toolTip1);
  		}
  
  		private void ultraGrid1_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
  		{
  			// Deletes the active row, which is taken to be the row whose delete button was
  			// clicked.
  			if( e.Cell.Column.Key == "_CTRL_DELETE_ROW")						ultraGrid1.DisplayLayout.ActiveRow.Delete(); 
  		}
  
      private void PrepareCustomFieldsGrid()
      {
  
  				// Only when custom fields are assigned is the sort button shown and the grid
  				// filled from the item's values.
  				m_hasAssignedCustomFields = Util.PrepareCustomFieldsGrid("WorkorderItem", ultraGridCustomFields);
  				if(m_hasAssignedCustomFields)
  				{
  						btnSortCustomFields.Visible = true;
  						Util.GridFromCustomFields(currentWorkorderItem, ultraGridCustomFields);
  						// Column index 2 is resized to fit all rows' content; this relies on the
  						// grid layout Util.PrepareCustomFieldsGrid builds.
  						ultraGridCustomFields.DisplayLayout.Bands[0].Columns[2].PerformAutoResize(Infragistics.Win.UltraWinGrid.PerformAutoSizeType.AllRowsInBand);
  				}				
  				else
  				{
  						btnSortCustomFields.Visible=false;
  				}
      }
  
  		/// <summary>
  		/// Every cell edit writes the whole grid back into the item's custom fields.
  		/// </summary>
  		private void ultraGridCustomFields_AfterCellUpdate(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
  		{
  			//do it on post
  			Util.GridToCustomFields(currentWorkorderItem,ultraGridCustomFields);
  		}
  
  		private void ultraGridCustomFields_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
  		{
  		}
  
  		private void ultraGridCustomFields_MouseDown(object sender, Infragistics.Win.UIElementEventArgs e)
  		{
  		}
  
  		private void tasksugrid_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
  		{
  			// Same one-time guard as the expenses grid. The tasks grid permits no add row, since
  			// tasks come in only through task groups.
  			if(m_tasksLayoutCompleted || tasksugrid.DisplayLayout.Bands[0].Columns.Count == 0)			return;
  
        tasksugrid.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.SortMulti;
        tasksugrid.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
        tasksugrid.DisplayLayout.ScrollBounds = ScrollBounds.ScrollToFill;
  
        //Force localized column names --before fetching grid settings so that col layouts are saved under localized names
        Util.GridPreLocalize("WorkorderItemTaskWFgrid", this.tasksugrid.DisplayLayout.Bands[0]);
  
        //Localize cursors
          Util.LocalizeHelperSuckOutKeys(this.Name, tasksugrid);
  
  				//Get columns and their layout
  				Util.FetchGridLayout("GridWFOTasks","", tasksugrid); 
          
  				foreach(UltraGridColumn c in this.tasksugrid.DisplayLayout.Bands[0].Columns)				c.Hidden = true;
  
  				// Only the completion type and task columns are visible.
  				tasksugrid.DisplayLayout.Bands[0].Columns["WorkorderItemTaskCompletionType"].Hidden = false;
  				tasksugrid.DisplayLayout.Bands[0].Columns["TaskID"].Hidden = false;
  
  				Util.LocalizeGrid(tasksugrid);
  
  				//Column drop down list DATA SETUP
  				//____________________________________
  
          
  
          //Completion type
          tasksugrid.DisplayLayout.ValueLists.Clear();
          tasksugrid.DisplayLayout.Bands[0].Columns["WorkorderItemTaskCompletionType"].ValueList=null;	//forget it's there to clear it
          ValueList uvlistcompletiontype = new ValueList();
          // The three completion types are the only values the drop-down accepts.
          uvlistcompletiontype.ValueListItems.Add(WorkorderItemTaskCompletionTypes.Incomplete, Util._ControlText.GetLocalizedText("WFTasksGridCompTypeNotCompleted"));
          uvlistcompletiontype.ValueListItems.Add(WorkorderItemTaskCompletionTypes.Complete, Util._ControlText.GetLocalizedText("WFTasksGridCompTypeCompletedAsReq"));
          uvlistcompletiontype.ValueListItems.Add(WorkorderItemTaskCompletionTypes.NotApplicable, Util._ControlText.GetLocalizedText("WFTasksGridCompTypeCompletedAsNotReq"));
          uvlistcompletiontype.SortStyle = ValueListSortStyle.Ascending;
          tasksugrid.DisplayLayout.Bands[0].Columns["WorkorderItemTaskCompletionType"].ValueList = uvlistcompletiontype;
          tasksugrid.DisplayLayout.Bands[0].Columns["WorkorderItemTaskCompletionType"].Style = ColumnStyle.DropDownValidate; 
  		tasksugrid.DisplayLayout.Bands[0].Columns["WorkorderItemTaskCompletionType"].AutoCompleteMode= AutoCompleteMode.Suggest;
  
  
  		
  				//Column drop down list DATA SETUP ENDS
  				//_________________________________________________
  		
  				LoadTasksGridTaskCacheValueList();
  
          Util.SetTextColumnsNullable(tasksugrid);
  
  				Util.SetAccessOnGrid(!workorder.IsWorkorderItemChildEditable(RootObjectTypes.WorkorderItemTask),tasksugrid,!workorder.IsWorkorderItemChildDeletable(RootObjectTypes.WorkorderItemTask ) );
  
         
          //8-1 CSLA 2 caused not-so-big-but-just-ugly bug: had to add this line otherwise upon creating a new task row the error glyphs would remain the same until edited
  				m_tasksLayoutCompleted=true;
  		}
  
  
  		///<summary>
  		///Loads the grid value list for tasks column in the task grid
  		///could be re-used to update it with additional tasks such as when returning from task adding/editing
  		///</summary>
  		private void LoadTasksGridTaskCacheValueList()
  		{
  			// Rebuilds the task list from taskcache on each call, including after the task-group
  			// dialog closes.
  			tasksugrid.DisplayLayout.Bands[0].Columns["TaskID"].ValueList=null;	//forget it's there to clear it
  				ValueList uvlisttaskid= new ValueList();
  				uvlisttaskid.ValueListItems.Add(System.Guid.Empty, Util.NoSelectionString);	//EMPTY for none selected
  				foreach(TaskPickList.TaskPickListInfo taskinfo in taskcache)
  				{
  					//If inactive, don't show UNLESS its the value saved in the item's record
  					if(false == taskinfo.Active) continue;
  					uvlisttaskid.ValueListItems.Add(taskinfo.ID, taskinfo.Name);
  				}
  				uvlisttaskid.SortStyle = ValueListSortStyle.Ascending;
  				
  				//Set all the value list entries for the tasks beloning to the workorder so that they're enabled for selecting
  				foreach(WorkorderItem wochecki in workorder.WorkorderItems)
  				{
  					foreach(WorkorderItemTask wourow in wochecki.Tasks)
  					{
  						ValueListItem oh = uvlisttaskid.FindByDataValue(wourow.TaskID);
  						if(oh == null)
  						{
  								//store the original name
  								ValueListItem g =uvlisttaskid.ValueListItems.Add(wourow.TaskID, taskcache[wourow.TaskID].Name);
  								g.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
  						}
  					}
  				}
  				tasksugrid.DisplayLayout.Bands[0].Columns["TaskID"].ValueList=uvlisttaskid;
  				tasksugrid.DisplayLayout.Bands[0].Columns["TaskID"].Style = ColumnStyle.DropDownValidate; 
  				tasksugrid.DisplayLayout.Bands[0].Columns["TaskID"].AutoCompleteMode= AutoCompleteMode.Suggest;
  				//16-11
  				tasksugrid.DisplayLayout.Bands[0].Columns["TaskID"].CellActivation = Activation.ActivateOnly;
  		}
  
  		private void tasksugrid_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
  		{
          Util.GridShowBrokenRulesErrorIcons(e);					//April 5 12:59 upon adding rule to set a generic language error string for all rows it stopped working and this fixed it
  			
          //Shade rows gray if the row is "Completed as not requested", leave black for everything else
  		//20-3 HIGHLIGHT
  			switch ((WorkorderItemTaskCompletionTypes)e.Row.Cells["WorkorderItemTaskCompletionType"].Value)
  			{
  				case (WorkorderItemTaskCompletionTypes.Complete):
  					e.Row.Appearance.BackColor = System.Drawing.SystemColors.Window;
  					e.Row.Appearance.ForeColor = System.Drawing.SystemColors.ControlText;
                      break;
  				case (WorkorderItemTaskCompletionTypes.Incomplete):
  					// Not-completed rows use the highlight colours so outstanding tasks stand out;
  					// tasks completed as not requested are grayed.
  					e.Row.Appearance.BackColor = System.Drawing.SystemColors.Highlight;
                      e.Row.Appearance.ForeColor = System.Drawing.SystemColors.HighlightText;
                      break;
  				case (WorkorderItemTaskCompletionTypes.NotApplicable):
  					e.Row.Appearance.BackColor = System.Drawing.SystemColors.Window;
  					e.Row.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
  					break;					 
  
  
  			}
  			//Recolour entire grid
  			tasksugrid.Update();					//This used to be required to make the changes above show, but, for some reason now once in a while shows proper grid and then reverts to showing
  													//what is surely the original colours, doesn't seem to hurt to leave it here.
  		}
  
  
  		///<summary>
  		///Re-sets all rows for proper crossout styles 
  		///</summary>
  		private void RefreshTaskColumnCrossOutStyle()
  		{
  			//Shade rows gray if the row is "Completed as not requested", leave black for everything else
  			foreach(UltraGridRow row in tasksugrid.Rows) 
  			{
  			//20-3 HIGHLIGHT
  			    switch ((WorkorderItemTaskCompletionTypes)row.Cells["WorkorderItemTaskCompletionType"].Value)
  				{
  					case (WorkorderItemTaskCompletionTypes.Complete):
  						row.Appearance.BackColor = System.Drawing.SystemColors.Window;
  						row.Appearance.ForeColor = System.Drawing.SystemColors.ControlText;
  						break;
  					case (WorkorderItemTaskCompletionTypes.Incomplete):
  						row.Appearance.BackColor = System.Drawing.SystemColors.Highlight;
  						row.Appearance.ForeColor = System.Drawing.SystemColors.HighlightText;
  						break;
  					case (WorkorderItemTaskCompletionTypes.NotApplicable):
  						row.Appearance.BackColor = System.Drawing.SystemColors.Window;
  						row.Appearance.ForeColor = System.Drawing.SystemColors.GrayText;
  						break;					 
  				}
  			}
  			
  		}
  
  		private void txtTaskOverall_TextChanged(object sender, System.EventArgs e)
  		{
  			m_ChangesMade=true;
  		}
  
  		private void tasksugrid_MouseDown(object sender, Infragistics.Win.UIElementEventArgs e)
  		{
  			Util.GridShowBrokenRulesToolTip (e, toolTip1);
  
  		}
  
  		private void tasksugrid_ClickCellButton(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
  		{
  			if( e.Cell.Column.Key == "_CTRL_DELETE_ROW")						tasksugrid.DisplayLayout.ActiveRow.Delete(); 
  		}
  
  		private void btnAddTaskGroup_Click(object sender, System.EventArgs e)
  		{
  			//Add a TaskGroup
  			//Fill the combo task group
  			
  			//Open here to add a task to the task group
  			TaskGroupsForm tgf = new TaskGroupsForm();
  			System.Guid TaskGroupID = System.Guid.Empty;
  			// A null combo value is treated like Empty and opens the dialog on a new group.
  			if(cmbTaskGroup.Value!=null)	TaskGroupID=(System.Guid)cmbTaskGroup.Value;
  			//if no groups exist this is new..
  			if(TaskGroupID != System.Guid.Empty)
  			{
          //Edit after double-click (opens in editable mode if access allows, or read-only if not)
  			    tgf.TaskGroupToEdit=TaskGroup.GetItem(TaskGroupID);
  			}
  			else
  			{
                //Must have create workorder access to alter the tasks
                if (AyaBizUtils.Right("TaskTaskGroupForm") < 3)
                    return;
  
                tgf.TaskGroupToEdit = TaskGroup.NewItem();
  			}
  
  
  			System.Windows.Forms.DialogResult res = tgf.ShowDialog();
  			if(tgf.ChangesMade)
  			{
                  //Deleted?
                  if (tgf.SelectedItemDeleted)
                      cmbTaskGroup.SelectedItem = cmbTaskGroup.EmptyValueListItem;
  
                  Util.FillGZComboBoxWithNameIDList("TaskGroup", cmbTaskGroup, false, System.Guid.Empty, false);
              }
              // The task cache is reloaded even when nothing changed, since the dialog may have
              // added tasks the grid list must accept.
              taskcache=TaskPickList.GetList();
              LoadTasksGridTaskCacheValueList();			
  
  		}
  
  		private void LoadTaskGroupCombo()
  		{
  			Util.FillGZComboBoxWithNameIDList("TaskGroup", cmbTaskGroup, false, System.Guid.Empty, false);
  		}
  
  		private void btnSelectTaskGroup_Click(object sender, Infragistics.Win.UltraWinEditors.EditorButtonEventArgs e)
  		{
  			//here add all inactive etc..
  			//Select from combo box
  			if(cmbTaskGroup.SelectedItem==null)	return; 	//disabled unless selection anyways this is for safety
  			// Skips the group when the Empty (no selection) entry is chosen, but the row colours
  			// are still refreshed and the form is still marked as changed.
  			if((System.Guid)cmbTaskGroup.SelectedItem.DataValue!=System.Guid.Empty)
  			{
  			    System.Guid id = (System.Guid)cmbTaskGroup.SelectedItem.DataValue;
  			    TaskGroup tg = TaskGroup.GetItem(id );
  			    foreach(TaskGroupTask tgt in tg.Tasks)
  			    {
  				    //load all items inserting into the row
  				    if(tgt.Active)
  				    {
  					    //6-1 Don't use grid insert because the business rule stuff screws up the grid templateadd stuff
  					    WorkorderItemTask wrowt = currentWorkorderItem.Tasks.Add(currentWorkorderItem );
  					    wrowt.TaskID=tgt.TaskID;
  					    wrowt.TaskGroupID = tg.ID;
  					    // Each added task starts as not completed, so it is drawn with the
  					    // highlight colours.
  					    wrowt.WorkorderItemTaskCompletionType=WorkorderItemTaskCompletionTypes.Incomplete;
  				    }
  			    }
  			}
  			
              RefreshTaskColumnCrossOutStyle();
  			m_ChangesMade=true;
  
  		}
  
  
  
  	}
  }
