/*
 * Builds an Edit menu for a drawing area and routes its commands to a DrawAreaBase. The
 * constructor creates eight sub-items and three ToolStripItem layouts that reuse those same item
 * instances with separators between groups. Every item's Click goes to one handler, which matches
 * the sender's Name and calls a virtual command method that forwards to the draw area. SetState
 * copies the computed *Enabled properties onto the items, so an item's Enabled value only reflects
 * the current drawing when SetState runs. Dispose disposes the items, empties the item array and
 * drops the draw area reference.
 */
#region Using Directives
using System;
using System.Drawing;
using System.Windows.Forms;
using DALDATOR.Core;

using DALDATOR.Properties;
#endregion

	#region ToolCoreDrawingMenuItemEdit

namespace DALDATOR.Core.Classes
{
	/// <summary>
	/// Menu item titled "Edit" whose sub-items act on the shapes held by the draw area passed to
	/// the constructor.
	/// </summary>
	public class ToolCoreDrawingMenuItemEdit:_ToolMenuItemBase
	{
		
		#region Fields (SubMenuItems)

		_ToolMenuItemBase _vSelectAll;
		_ToolMenuItemBase _vDeleteAll;
		_ToolMenuItemBase _vDeleteSelection;
		_ToolMenuItemBase _vCopySelection;
		_ToolMenuItemBase _vPaste;
		_ToolMenuItemBase _vMoveSelectedToFront;
		_ToolMenuItemBase _vMoveSelectedToBack;
		_ToolMenuItemBase _vShowPropertiesDialog;


		/// <summary>
		/// Flat list of all eight items with no separators; SubMenuItems returns it and Dispose
		/// walks it.
		/// </summary>
		_ToolMenuItemBase[] _vSubMenuItems;
		#endregion
		
		#region Fields (SubMenuItemsSchema)

		/// <summary>
		/// The three layout arrays hold the same item objects as _vSubMenuItems, so an item placed
		/// in one ToolStrip is not a separate copy from the one in another layout.
		/// </summary>
		ToolStripItem[] _vSubMenuItemsSchemaSelection;
		ToolStripItem[] _vSubMenuItemsSchemaAll;
		
		ToolStripItem[] _vSubMenuItemsSchema;
		#endregion
		
		#region Fields (Members)

		/// <summary>
		/// Target of every command and the source of every enabled check; set to null by Dispose.
		/// </summary>
		DrawAreaBase _vDrawArea;
		#endregion
		
		#region Constructor

		/// <summary>
		/// Each item gets an identical Name and Text, and MenuItem_Click dispatches on Name, so
		/// changing a Name changes which command that click runs.
		/// </summary>
		public ToolCoreDrawingMenuItemEdit(DrawAreaBase vDrawArea):base()
		{
			_vDrawArea=vDrawArea;

			_vSelectAll=new _ToolMenuItemBase();
			_vSelectAll.Name="SelectAll";
			_vSelectAll.Text="SelectAll";
			_vSelectAll.Image=Resources.Select;
			_vSelectAll.Click+=new EventHandler(MenuItem_Click);

			_vDeleteAll=new _ToolMenuItemBase();
			_vDeleteAll.Name="DeleteAll";
			_vDeleteAll.Text="DeleteAll";
			_vDeleteAll.Image=Resources.Delete;
            _vDeleteAll.Click += new EventHandler(MenuItem_Click);

            _vDeleteSelection = new _ToolMenuItemBase();
            _vDeleteSelection.Name = "DeleteSelected";
            _vDeleteSelection.Text = "DeleteSelected";
            _vDeleteSelection.Image = Resources.Delete;
            _vDeleteSelection.Click += new EventHandler(MenuItem_Click);

            _vCopySelection = new _ToolMenuItemBase();
			_vCopySelection.Name="Copy";
			_vCopySelection.Text="Copy";
			_vCopySelection.Image=Resources.Copy;
			_vCopySelection.Click += new EventHandler(MenuItem_Click);

            _vPaste = new _ToolMenuItemBase();
			_vPaste.Name="Paste";
			_vPaste.Text="Paste";
			_vPaste.Image=Resources.Paste;
			_vPaste.Click += new EventHandler(MenuItem_Click);

            _vMoveSelectedToFront = new _ToolMenuItemBase();
            _vMoveSelectedToFront.Name = "MoveSelectedToFront";
            _vMoveSelectedToFront.Text = "MoveSelectedToFront";
            _vMoveSelectedToFront.Image = Resources.BringToFront;
			_vMoveSelectedToFront.Click+=new EventHandler(MenuItem_Click);

			_vMoveSelectedToBack=new _ToolMenuItemBase();
			_vMoveSelectedToBack.Name="MoveSelectedToBack";
            _vMoveSelectedToBack.Text = "MoveSelectedToBack";
            _vMoveSelectedToBack.Image = Resources.BringToBack;
			_vMoveSelectedToBack.Click+=new EventHandler(MenuItem_Click);

			_vShowPropertiesDialog=new _ToolMenuItemBase();
			_vShowPropertiesDialog.Name="ShowPropertiesDialog";
			_vShowPropertiesDialog.Text="ShowPropertiesDialog";
			_vShowPropertiesDialog.Image=Resources.Edit;
			_vShowPropertiesDialog.Click+=new EventHandler(MenuItem_Click);




			// Separators are not in this list, so Dispose does not reach the separators created
			// for the layout arrays below.
			_vSubMenuItems=new _ToolMenuItemBase[]{
													  _vSelectAll,									   
													  _vDeleteAll,									   
													  _vDeleteSelection,
													  _vCopySelection,
													  _vPaste,
													  _vMoveSelectedToFront,
													  _vMoveSelectedToBack,
													  _vShowPropertiesDialog
												  };

			// Layout for actions on the whole drawing: select all, delete all, paste and
			// properties.
			_vSubMenuItemsSchemaAll=new ToolStripItem[]{														
														 _vSelectAll,
														 _vDeleteAll,  
														 new ToolStripSeparator(),
														 _vPaste,
														 new ToolStripSeparator(),
														 _vShowPropertiesDialog
													 };
			// Layout for actions on the current selection; note it lists MoveSelectedToBack before
			// MoveSelectedToFront.
			_vSubMenuItemsSchemaSelection=new ToolStripItem[]{														 
														 _vDeleteSelection,
														 
														 new ToolStripSeparator(),
														 _vCopySelection,
														 
														 new ToolStripSeparator(),
														 _vMoveSelectedToBack,
														 _vMoveSelectedToFront,
														 
														 new ToolStripSeparator(),
														 _vShowPropertiesDialog
													 };
			// Combined selection-and-paste layout, returned by SubMenuItemsSchema when the draw
			// area and its list are present and Parent is null.
			_vSubMenuItemsSchema=new ToolStripItem[]{														 
														 _vDeleteSelection,
														 
														 new ToolStripSeparator(),
														 _vCopySelection,_vPaste,
														 
														 new ToolStripSeparator(),
														 _vMoveSelectedToFront,_vMoveSelectedToBack,
														 
														 new ToolStripSeparator(),
														 _vShowPropertiesDialog
													 };
			this.Text="Edit";

			// Called last so that the item fields and arrays are already filled when the base
			// class runs it.
			this.RestoreSubItems();
		}
		#endregion
		
		#region Method(s)
		
		#region Events

		/// <summary>
		/// Returns without doing anything when the draw area is null or empty; the sender is cast
		/// to ToolStripMenuItem, so this handler expects to be attached only to menu items.
		/// </summary>
		void MenuItem_Click(object sender, System.EventArgs e)
		{
			if(DrawAreaBase.IsNullOrEmpty(_vDrawArea))
				return;

			string name=((ToolStripMenuItem)sender).Name;
			
			// The checks are independent ifs, not else-ifs; because all eight Names differ,
			// exactly one command runs per click, but two items sharing a Name would both fire.
			if(name==this.MenuItemSelectAll.Name)
			{
				EditSelectAllCommand();
			}
			if(name==this.MenuItemDeleteAll.Name)
			{
				EditDeleteAllCommand();
			}
			
			if(name==this.MenuItemDeleteSelection.Name)
			{
				EditDeleteSelectionCommand();
			}
			if(name==this.MenuItemCopySelection.Name)
			{
				EditCopyCommand();
			}
			if(name==this.MenuItemPaste.Name)
			{
				EditPasteCommand();
			}
			if(name==this.MenuItemMoveSelectedToFront.Name)
			{
				EditMoveSelectedToFrontCommand();
			}
			if(name==this.MenuItemMoveSelectedToBack.Name)
			{
				EditMoveSelectedToBackCommand();
			}
			if(name==this.MenuItemShowPropertiesDialog.Name)
			{
				EditShowPropertiesDialogCommand();
			}
		}

     
		
		/// <summary>
		/// The command methods are override points for subclasses; they do not test _vDrawArea
		/// themselves and rely on MenuItem_Click having checked it first.
		/// </summary>
		protected virtual void EditSelectAllCommand()
		{
			_vDrawArea.EditSelectAll();
		}
		protected virtual void EditDeleteAllCommand()
		{
			_vDrawArea.EditDeleteAll();
		}
		protected virtual void EditDeleteSelectionCommand()
		{
			_vDrawArea.EditDeleteSelection();
		}
		protected virtual void EditCopyCommand()
		{
			_vDrawArea.EditCopy();
		}
		protected virtual void EditPasteCommand()
		{
			_vDrawArea.EditPaste();
		}
		protected virtual void EditShowPropertiesDialogCommand()
		{
			_vDrawArea.EditShowPropertiesDialog();
		}
		protected virtual void EditMoveSelectedToBackCommand()
		{
			_vDrawArea.EditMoveSelectedToBack();
		}
		protected virtual void EditMoveSelectedToFrontCommand()
		{
			_vDrawArea.EditMoveSelectedToFront();
		}

        #endregion

		/// <summary>
		/// Applies each computed Enabled property to its item; the enabled rules are virtual, so a
		/// subclass can change them without overriding this method.
		/// </summary>
		public override void SetState ()
		{
			this.MenuItemSelectAll.Enabled=  this.MenuItemSelectAllEnabled;
            this.MenuItemDeleteAll.Enabled = this.MenuItemDeleteAllEnabled;
            this.MenuItemDeleteSelection.Enabled = this.MenuItemDeleteSelectionEnabled;
            this.MenuItemCopySelection.Enabled = this.MenuItemCopySelectionEnabled;
            this.MenuItemPaste.Enabled = this.MenuItemPasteEnabled;
            this.MenuItemMoveSelectedToBack.Enabled = this.MenuItemMoveSelectedToBackEnabled;
            this.MenuItemMoveSelectedToFront.Enabled= this.MenuItemMoveSelectedToFrontEnabled;
            this.MenuItemShowPropertiesDialog.Enabled = this.MenuItemShowPropertiesDialogEnabled;
		}

		#endregion
		
		#region Properties
        #region Properties SubMenuItems
		public override _ToolMenuItemBase[] SubMenuItems
		{
			get
			{
				return _vSubMenuItems;
			}
		}

        #endregion

        #region Properties SubMenuItemsSchema

        /// <summary>
        /// Falls back to the base layout in three cases: no usable draw area, a null DrawList, or a
        /// non-null Parent. Only when none of these holds is the combined _vSubMenuItemsSchema
        /// returned.
        /// </summary>
        public override ToolStripItem[] SubMenuItemsSchema
        {
            get
            {
                if (DrawAreaBase.IsNullOrEmpty(_vDrawArea))
                    return base.SubMenuItemsSchema;
                if (_vDrawArea.DrawList == null)
                    return base.SubMenuItemsSchema;
                if (this.Parent != null)
                    return base.SubMenuItemsSchema;

                return _vSubMenuItemsSchema;
            }
        }

		/// <summary>
		/// Not read anywhere in this class; callers or subclasses can pick this layout instead of
		/// SubMenuItemsSchema.
		/// </summary>
		public virtual ToolStripItem[] SubMenuItemsSchemaAll
		{
			get
			{
				return _vSubMenuItemsSchemaAll ;
			}
		}
		/// <summary>
		/// Like SubMenuItemsSchemaAll, exposed for callers or subclasses and not used inside this
		/// class.
		/// </summary>
		public virtual ToolStripItem[] SubMenuItemsSchemaSelection
		{
			get
			{
				return _vSubMenuItemsSchemaSelection ;
			}
		}
        #endregion
		
		#region Properties SubMenuItems One By One
		public _ToolMenuItemBase MenuItemSelectAll
		{
			get
			{
				return _vSelectAll;
			}
		}

		public _ToolMenuItemBase MenuItemDeleteAll
		{
			get
			{
				return _vDeleteAll;
			}
		}

		public _ToolMenuItemBase MenuItemDeleteSelection
		{
			get
			{
				return _vDeleteSelection;
			}
		}

		public _ToolMenuItemBase MenuItemCopySelection
		{
			get
			{
				return _vCopySelection;
			}
		}

		public _ToolMenuItemBase MenuItemPaste
		{
			get
			{
				return _vPaste;
			}
		}


		public _ToolMenuItemBase MenuItemMoveSelectedToFront
		{
			get
			{
				return _vMoveSelectedToFront;
			}
		}


		public _ToolMenuItemBase MenuItemMoveSelectedToBack
		{
			get
			{
				return _vMoveSelectedToBack;
			}
		}


		public _ToolMenuItemBase MenuItemShowPropertiesDialog
		{
			get
			{
				return _vShowPropertiesDialog;
			}
		}

		#endregion
		
		#region Properties SubMenuItems Enabled

		/// <summary>
		/// Needs at least one shape with not all of them already selected: Count 3 with
		/// Selection.Length 1 gives true, and Count 3 with Selection.Length 3 gives false. This
		/// check uses Selection.Length, whereas the others use SelectionCount.
		/// </summary>
		public virtual bool MenuItemSelectAllEnabled
		{
			get
			{
				return ( !DrawAreaBase.IsNullOrEmpty(_vDrawArea) && !_vDrawArea.ReadOnly &&
							 _vDrawArea.DrawList != null &&
							(_vDrawArea.DrawList.Count > 0) && (_vDrawArea.DrawList.Count!= _vDrawArea.DrawList.Selection.Length));

			}
		}
        /// <summary>
        /// Needs a writable area and a non-empty DrawList; whether anything is selected does not
        /// matter.
        /// </summary>
        public virtual bool MenuItemDeleteAllEnabled
        {
            get
            {
                return (!DrawAreaBase.IsNullOrEmpty(_vDrawArea) && !_vDrawArea.ReadOnly &&
                            _vDrawArea.DrawList != null &&
                            _vDrawArea.DrawList.Count > 0);

            }
        }
        /// <summary>
        /// Needs at least one selected shape in a writable area.
        /// </summary>
        public virtual bool MenuItemDeleteSelectionEnabled
        {
            get
            {
                return (!DrawAreaBase.IsNullOrEmpty(_vDrawArea) && !_vDrawArea.ReadOnly &&
                            _vDrawArea.DrawList != null &&
                            _vDrawArea.DrawList.SelectionCount > 0);

            }
        }
        /// <summary>
        /// Same rule as delete-selection; copying is also disabled when the area is ReadOnly.
        /// </summary>
        public virtual bool MenuItemCopySelectionEnabled
        {
            get
            {
                return (!DrawAreaBase.IsNullOrEmpty(_vDrawArea) && !_vDrawArea.ReadOnly &&
                            _vDrawArea.DrawList != null &&
                            _vDrawArea.DrawList.SelectionCount > 0);

            }
        }
        /// <summary>
        /// Depends only on the clipboard flag and ReadOnly, not on DrawList, so it can be true even
        /// when DrawList is null.
        /// </summary>
        public virtual bool MenuItemPasteEnabled
        {
            get
            {
                return (!DrawAreaBase.IsNullOrEmpty(_vDrawArea) && !_vDrawArea.ReadOnly &&
                            _vDrawArea.ClipboardCopyed);
            }
        }
        /// <summary>
        /// Needs a selection and at least two shapes: with Count 1, there is nothing else to move
        /// the shape in front of.
        /// </summary>
        public virtual bool MenuItemMoveSelectedToFrontEnabled
        {
            get
            {
                return (!DrawAreaBase.IsNullOrEmpty(_vDrawArea) && !_vDrawArea.ReadOnly &&
                            _vDrawArea.DrawList != null &&
                            _vDrawArea.DrawList.SelectionCount > 0 &&
                            _vDrawArea.DrawList.Count > 1 );
            }
        }
        /// <summary>
        /// Same rule as move-to-front: SelectionCount &gt; 0 and Count &gt; 1.
        /// </summary>
        public virtual bool MenuItemMoveSelectedToBackEnabled
        {
            get
            {
                return (!DrawAreaBase.IsNullOrEmpty(_vDrawArea) && !_vDrawArea.ReadOnly &&
                            _vDrawArea.DrawList != null &&
                            _vDrawArea.DrawList.SelectionCount > 0 &&
                            _vDrawArea.DrawList.Count > 1 );
            }
        }
        /// <summary>
        /// Needs at least one selected shape, so the dialog always has something to show.
        /// </summary>
        public virtual bool MenuItemShowPropertiesDialogEnabled
        {
            get
            {
                return (!DrawAreaBase.IsNullOrEmpty(_vDrawArea) && !_vDrawArea.ReadOnly &&
                            _vDrawArea.DrawList != null &&
                            _vDrawArea.DrawList.SelectionCount > 0);
            }
        }

		#endregion
		
		#region Properties Members

		/// <summary>
		/// Read-only access to the draw area given to the constructor; it returns null after
		/// Dispose.
		/// </summary>
		public DrawAreaBase DrawArea
		{
			get
			{return _vDrawArea;}
		}
		#endregion

		#endregion
		
		#region  Dispose and Destructor

		/// <summary>
		/// The IsDisposed guard makes repeat calls do nothing. The items are disposed whatever the
		/// value of disposing, and afterwards SubMenuItems returns an empty array rather than the
		/// disposed items.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if(IsDisposed)
				return;

				// Items that were already disposed elsewhere are skipped, so an item is not
				// disposed twice here.
				foreach(_ToolMenuItemBase item in this.SubMenuItems)
				{
					if(!item.IsDisposed )
						item.Dispose();
				}

				_vSubMenuItems=new _ToolMenuItemBase[]{};

				_vDrawArea=null;

			
			// The base dispose runs last, after the sub-items have been released and the draw area
			// reference cleared.
			base.Dispose (disposing);
		}
		#endregion
		
	}
}
	#endregion
