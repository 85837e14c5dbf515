/*
 * Modal dialog that lets the user reorder the side bar's items and choose which are shown, as a
 * checked list in which each row wraps one item. Move up and Move down swap the selected row with
 * its neighbour and keep its check state, and Reset restores the list. Ok writes each row's
 * position as the item's Index and its check as Visible. In design mode these writes go through
 * property descriptors inside a designer transaction. Cancel closes the dialog without touching
 * the items.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel.Design;

namespace DorteRix.Controls.Bars
{
    internal class SideBarConfigurationDialog : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;
		private System.Windows.Forms.CheckedListBox checkedListBoxItems;
		private System.Windows.Forms.Button buttonMoveUp;
		private System.Windows.Forms.Button buttonMoveDown;
		private System.Windows.Forms.Button buttonReset;
		private System.Windows.Forms.Button buttonOk;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Label label1;

        private SideBar pSideBar;
        /// <summary>
        /// Index of the last row handled by the selection handler; starting at -1 makes the first
        /// selection count as a change.
        /// </summary>
        private int pCurrentSelectedIndex = -1;

        public SideBarConfigurationDialog(SideBar sideBar)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            pSideBar = sideBar;

            // The list starts from the bar's current items in collection order, each row checked
            // when its item is visible.
            LoadItems(sideBar);
        }

        #region Private Classes
        /// <summary>
        /// Wraps a side bar item so the list shows its Text and the Ok handler can get the item
        /// back from each row.
        /// </summary>
        private class ListItem
        {
            private SideBarItem pSideBarItem;

            public SideBarItem SideBarItem
            {
                get { return (pSideBarItem); }
            }

            public ListItem(SideBarItem item)
            {
                pSideBarItem = item;
            }

            public override string ToString()
            {
                return (pSideBarItem.Text);
            }
        }
        #endregion

        private void buttonMoveDown_Click(object sender, System.EventArgs e)
        {
            try
            {
                int selectedIndex;

                selectedIndex = this.checkedListBoxItems.SelectedIndex;

                // Nothing happens on the last row. The check state is read before removal because
                // a row that is removed and inserted again comes back unchecked; with rows A, B, C
                // and B selected, B is inserted at index 2 and selected there.
                if (selectedIndex < checkedListBoxItems.Items.Count - 1)
                {
                    Object item;
                    bool check;

                    item = checkedListBoxItems.Items[selectedIndex];
                    check = checkedListBoxItems.GetItemChecked(selectedIndex);

                    checkedListBoxItems.Items.Remove(item);
                    checkedListBoxItems.Items.Insert(selectedIndex + 1, item);
                    checkedListBoxItems.SetItemChecked(selectedIndex + 1, check);
                    checkedListBoxItems.SelectedIndex = selectedIndex + 1;
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        private void buttonMoveUp_Click(object sender, System.EventArgs e)
        {
            try
            {
                int selectedIndex;

                selectedIndex = this.checkedListBoxItems.SelectedIndex;

                // Works like Move down in the other direction: the first row cannot move up, and
                // the row is inserted one place earlier with its check state and stays selected.
                if (selectedIndex > 0)
                {
                    Object item;
                    bool check;

                    item = checkedListBoxItems.Items[selectedIndex];
                    check = checkedListBoxItems.GetItemChecked(selectedIndex);

                    checkedListBoxItems.Items.Remove(item);
                    checkedListBoxItems.Items.Insert(selectedIndex - 1, item);
                    checkedListBoxItems.SetItemChecked(selectedIndex - 1, check);
                    checkedListBoxItems.SelectedIndex = selectedIndex - 1;
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        private void buttonOk_Click(object sender, System.EventArgs e)
        {
            try
            {
                DesignerTransaction designerTransaction = null;
                PropertyDescriptor visibleDescriptor = null;
                PropertyDescriptor indexDescriptor = null;

                // In design mode each change goes through the SideBarItem property descriptors so
                // the designer records it, and the transaction groups all of them into one
                // undoable step named after the bar.
                if (pSideBar.IsDesignMode)
                {
                    IDesignerHost idh;

                    idh = (IDesignerHost)pSideBar.GetDesignTimeService(typeof(IDesignerHost));
                    visibleDescriptor = TypeDescriptor.GetProperties(typeof(SideBarItem)).Find("Visible", false);
                    indexDescriptor = TypeDescriptor.GetProperties(typeof(SideBarItem)).Find("Index", false);
                    designerTransaction = idh.CreateTransaction("Configure SideBar " + pSideBar.Name + " options");
                }

                // Row position becomes the item's Index, so after C is moved to the top of A, B, C
                // the items get indexes C 0, A 1, B 2.
                for (int i = 0; i < checkedListBoxItems.Items.Count; i++)
                {
                    SideBarItem item;
                    
                    item = ((ListItem)checkedListBoxItems.Items[i]).SideBarItem;
                    
                    if (!pSideBar.IsDesignMode)
                    {
                        item.Index = i;
                        item.Visible = checkedListBoxItems.GetItemChecked(i);
                    }
                    else
                    {
                        indexDescriptor.SetValue(item, i);
                        visibleDescriptor.SetValue(item, checkedListBoxItems.GetItemChecked(i));
                    }
                }

                if (designerTransaction != null)
                    designerTransaction.Commit();
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        private void buttonReset_Click(object sender, System.EventArgs e)
        {
            try
            {
                // At run time the list is rebuilt from the bar's stored reset states, in their
                // stored order and visibility, with each item looked up by name. In design mode it
                // is reloaded from the bar's current items, which drops the edits made in the
                // dialog.
                if (!pSideBar.IsDesignMode)
                {
                    checkedListBoxItems.Items.Clear();

                    foreach (BarItemResetState barItemState in pSideBar.SideBarItemResetStates)
                    {
                        SideBarItem sideBarItem;

                        sideBarItem = pSideBar.Items.Find(barItemState.Name);
                        checkedListBoxItems.Items.Add(new ListItem(sideBarItem), barItemState.Visible);
                    }
                }
                else
                {
                    LoadItems(pSideBar);
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }

        private void checkedListBoxItems_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            try
            {
                // With no selection both move buttons are disabled; otherwise Move up is enabled
                // except on the first row and Move down except on the last.
                if (this.checkedListBoxItems.SelectedIndex != -1)
                {
                    this.buttonMoveUp.Enabled = this.checkedListBoxItems.SelectedIndex > 0;
                    this.buttonMoveDown.Enabled = this.checkedListBoxItems.SelectedIndex < checkedListBoxItems.Items.Count - 1;

                    // Selecting the same row again skips the checkbox test below.
                    if (pCurrentSelectedIndex != this.checkedListBoxItems.SelectedIndex)
                    {
                        Point mousePosition;
                        Rectangle itemBounds;
                        Rectangle checkBoxBounds;
                        
                        pCurrentSelectedIndex = this.checkedListBoxItems.SelectedIndex;
                        
                        mousePosition = this.checkedListBoxItems.PointToClient(Cursor.Position);
                        itemBounds = this.checkedListBoxItems.GetItemRectangle(this.checkedListBoxItems.SelectedIndex);
                        // This is a bit of a hack, but I think it's as good a solution as any to detect if
                        // the checkbox is clicked
                        checkBoxBounds = new Rectangle(3, itemBounds.Top + 2, 12, 12);
                        // The cursor position is converted to list coordinates and tested against
                        // a 12 by 12 square at x 3, 2 pixels below the row's top; a hit flips that
                        // row's check.
                        if (checkBoxBounds.Contains(mousePosition))
                        {
                            // Checkbox is clicked inside the SelectChanged, so we only get this
                            // event once even in WinXp with its checkbox styles
                            this.checkedListBoxItems.SetItemChecked(this.checkedListBoxItems.SelectedIndex, !this.checkedListBoxItems.GetItemChecked(this.checkedListBoxItems.SelectedIndex));
                        }
                    }
                }
                else
                {
                    buttonMoveUp.Enabled = false;
                    buttonMoveDown.Enabled = false;
                }
            }
            catch (Exception ex)
            {
                ExceptionHandler.Process(ex);
            }
        }
        #region Misc and Utility Code
        /// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Errors during disposal are passed to ExceptionHandler instead of propagating.
			try 
			{
				if(disposing)
				{
					if(components != null)
					{
						components.Dispose();
					}
				}
				base.Dispose(disposing);
			}
			catch(Exception ex)
			{
				ExceptionHandler.Process(ex); 
			}
		}
        /// <summary>
        /// Clears the list first, so calling it again, as Reset does in design mode, replaces the
        /// rows instead of adding to them.
        /// </summary>
        private void LoadItems(SideBar sideBar)
        {
            checkedListBoxItems.Items.Clear();
            foreach (SideBarItem item in sideBar.Items)
            {
                checkedListBoxItems.Items.Add(new ListItem(item), item.Visible);
            }
        }
       #endregion

        #region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.checkedListBoxItems = new System.Windows.Forms.CheckedListBox();
            this.buttonMoveUp = new System.Windows.Forms.Button();
            this.buttonMoveDown = new System.Windows.Forms.Button();
            this.buttonReset = new System.Windows.Forms.Button();
            this.buttonOk = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this.label1 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // checkedListBoxItems
            // 
            this.checkedListBoxItems.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.checkedListBoxItems.FormattingEnabled = true;
            this.checkedListBoxItems.IntegralHeight = false;
            this.checkedListBoxItems.Location = new System.Drawing.Point(12, 32);
            this.checkedListBoxItems.Name = "checkedListBoxItems";
            this.checkedListBoxItems.Size = new System.Drawing.Size(213, 139);
            this.checkedListBoxItems.TabIndex = 1;
            this.checkedListBoxItems.SelectedIndexChanged += new System.EventHandler(this.checkedListBoxItems_SelectedIndexChanged);
            // 
            // buttonMoveUp
            // 
            this.buttonMoveUp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonMoveUp.Enabled = false;
            this.buttonMoveUp.Location = new System.Drawing.Point(235, 32);
            this.buttonMoveUp.Name = "buttonMoveUp";
            this.buttonMoveUp.Size = new System.Drawing.Size(75, 23);
            this.buttonMoveUp.TabIndex = 2;
            this.buttonMoveUp.Text = "Move up";
            this.buttonMoveUp.UseVisualStyleBackColor = true;
            this.buttonMoveUp.Click += new System.EventHandler(this.buttonMoveUp_Click);
            // 
            // buttonMoveDown
            // 
            this.buttonMoveDown.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonMoveDown.Enabled = false;
            this.buttonMoveDown.Location = new System.Drawing.Point(235, 64);
            this.buttonMoveDown.Name = "buttonMoveDown";
            this.buttonMoveDown.Size = new System.Drawing.Size(75, 23);
            this.buttonMoveDown.TabIndex = 3;
            this.buttonMoveDown.Text = "Move down";
            this.buttonMoveDown.UseVisualStyleBackColor = true;
            this.buttonMoveDown.Click += new System.EventHandler(this.buttonMoveDown_Click);
            // 
            // buttonReset
            // 
            this.buttonReset.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonReset.Location = new System.Drawing.Point(235, 106);
            this.buttonReset.Name = "buttonReset";
            this.buttonReset.Size = new System.Drawing.Size(75, 23);
            this.buttonReset.TabIndex = 4;
            this.buttonReset.Text = "Reset";
            this.buttonReset.UseVisualStyleBackColor = true;
            this.buttonReset.Click += new System.EventHandler(this.buttonReset_Click);
            // 
            // buttonOk
            // 
            this.buttonOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonOk.Location = new System.Drawing.Point(150, 178);
            this.buttonOk.Name = "buttonOk";
            this.buttonOk.Size = new System.Drawing.Size(75, 23);
            this.buttonOk.TabIndex = 5;
            this.buttonOk.Text = "Ok";
            this.buttonOk.UseVisualStyleBackColor = true;
            this.buttonOk.Click += new System.EventHandler(this.buttonOk_Click);
            // 
            // buttonCancel
            // 
            this.buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Location = new System.Drawing.Point(235, 178);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(75, 23);
            this.buttonCancel.TabIndex = 6;
            this.buttonCancel.Text = "Cancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            // 
            // panel1
            // 
            this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.panel1.Location = new System.Drawing.Point(144, 15);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(170, 4);
            this.panel1.TabIndex = 7;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(4, 8);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(136, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "Display &buttons in this order";
            // 
            // SideBarConfigurationDialog
            // 
            this.AcceptButton = this.buttonOk;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new System.Drawing.Size(320, 206);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.checkedListBoxItems);
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.buttonOk);
            this.Controls.Add(this.buttonReset);
            this.Controls.Add(this.buttonMoveDown);
            this.Controls.Add(this.buttonMoveUp);
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SideBarConfigurationDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Side Bar Options";
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
