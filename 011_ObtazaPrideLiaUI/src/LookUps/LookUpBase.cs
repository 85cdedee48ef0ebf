/*
 * Base lookup editor that applies shared dropdown settings, binds a list or table and sizes the
 * dropdown to the item count, capped at 20. Derived lookups bind through DataBind. When their
 * popup is created, they call HideAllColumns and then ShowColumn for the columns they want.
 * Requesting the popup sets a wait cursor on the owning form when there is data and a linked
 * popup, and the Popup event restores the default cursor.
 */
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Popup;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System;
using System.Data;

namespace Obtaza.PrideLia.UI.LookUps
{
    public class LookUpBase : LookUpEdit
    {
        #region Public Methods
        /// <summary>
        /// Set the DropDownRows properties based on the dataSourceCount
        /// </summary>
        /// <param name="dataSourceCount"></param>
        public void SetDropDownRows(int dataSourceCount)
        {
            // Example: 7 items gives 7 dropdown rows, 35 gives 20, and an empty source gives 0.
            if (dataSourceCount < 20)
            {
                Properties.DropDownRows = dataSourceCount;
            }
            else
            {
                Properties.DropDownRows = 20;
            }
        }
        #endregion

        #region Protected Methods
        public LookUpBase()
        {
            Properties.NullText = string.Empty;
            // The text box cannot be typed into, so values are picked only from the popup list.
            Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            Properties.SearchMode = DevExpress.XtraEditors.Controls.SearchMode.OnlyInPopup;
            Properties.DropDownRows = 20;
            Properties.PopupWidth = 300;

            Popup += new EventHandler(LookUpBase_Popup);
            QueryPopUp += new CancelEventHandler(LookUpBase_QueryPopUp); 
        }
        protected void DataBind(IList dataSource)
        {
            Properties.DataSource = dataSource;
            // The dropdown height follows the bound item count, so rebinding with a different list
            // resizes it.
            SetDropDownRows(dataSource.Count);
        }
        protected void DataBind(IBindingList dataSource)
        {
            Properties.DataSource = dataSource;
            SetDropDownRows(dataSource.Count);
        }
        protected void DataBind(DataTable dataSource)
        {
            Properties.DataSource = dataSource;
            SetDropDownRows(dataSource.Rows.Count);
        }
        /// <summary>
        /// Hide al columns
        /// </summary>
        protected void HideAllColumns()
        {
            foreach (DevExpress.XtraEditors.Controls.LookUpColumnInfo col in Properties.Columns)
            {
                col.Visible = false;
            }
        }
        protected void ShowColumn(string fieldName, string title, int width)
        {
            // Derived classes call this inside try/catch, so an exception here still lets their
            // popup form be returned.
            Properties.Columns[fieldName].Visible = true;
            Properties.Columns[fieldName].Caption = title;
            Properties.Columns[fieldName].Width = width;
        }
        #endregion

        #region Private Methods
        private void LookUpBase_Popup(object sender, EventArgs e)
        {
            try
            {
                // Restores the cursor that was set to waiting when the popup was requested. If the
                // control is not on a form, FindForm returns null and the exception is swallowed.
                this.FindForm().Cursor = Cursors.Default;
            }
            catch (Exception)
            {
            }
        }
        private void LookUpBase_QueryPopUp(object sender, CancelEventArgs e)
        {
            try
            {
                // An unbound lookup, an empty DataTable or no linked popup returns early and
                // leaves the cursor unchanged.
                if (Properties.DataSource == null)
                {
                    return;
                }

                if (Properties.DataSource.GetType() == typeof(DataTable))
                {
                    //If user is using a table and no data is found then do not pop the window up
                    if (((DataTable)Properties.DataSource).Rows.Count == 0) { return; }
                }
                else if (Properties.DataSource.GetType().BaseType == typeof(IBindingList))
                {
                    //If user is using a list and no data is found then do not pop the window up
                    if (((IBindingList)Properties.DataSource).Count == 0) { return; }
                }


                //If no popupform is loaded capture code
                if (Properties.LinkCount == 0) { return; }

                this.FindForm().Cursor = Cursors.WaitCursor;
            }
            catch (Exception)
            {
            }
        }
        #endregion
    }
}
