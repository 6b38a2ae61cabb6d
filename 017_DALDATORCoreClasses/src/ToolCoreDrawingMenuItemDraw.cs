using System;
using System.Windows.Forms;
using DALDATOR.Core.Enums;
using DALDATOR.Core.INTERFACEs;

using DALDATOR.Properties;

namespace DALDATOR.Core.Classes
{
    /// <summary>
    /// Combination of controls used from a menu user interface
    /// </summary>
    public class ToolCoreDrawingMenuItemDraw : ToolMenuItemBase, IToolEnabledProperty
    {
        /// <summary>
        /// pointer tool item
        /// </summary>
        private ToolStripMenuItem _Pointer;

        /// <summary>
        /// Point tool item
        /// </summary>
        private ToolStripMenuItem _Point;

        /// <summary>
        /// Line tool item
        /// </summary>
        private ToolStripMenuItem _Line;

        /// <summary>
        /// rectangle tool item
        /// </summary>
        private ToolStripMenuItem _Rectangle;

        /// <summary>
        /// Ellipse tool item
        /// </summary>
        private ToolStripMenuItem _Ellipse;

        /// <summary>
        /// polygon tool item
        /// </summary>
        private ToolStripMenuItem _Polygon;

        /// <summary>
        /// Draw Area
        /// </summary>
        private DrawAreaBase _vDrawArea;

        /// <summary>
        /// Initializes a new instance of the <see cref="ToolCoreDrawingMenuItemDraw"/> class.
        /// </summary>
        public ToolCoreDrawingMenuItemDraw(DrawAreaBase vDrawArea)
        {
            // This body expects CreateToolMenuItems to have run already; otherwise the item fields
            // are null here.
            _vDrawArea = vDrawArea;
            _Pointer.Text = "Pointer";
            _Pointer.Name = "ToolMenuItemPointer";
            _Pointer.Image = Resources.Pointer;
            _Pointer.Click += Clicked;

            _Point.Text = "Point";
            _Point.Name = "ToolMenuItemPoint";
            _Point.Image = Resources.Point;
            _Point.Click += Clicked;

            _Line.Text = "Line";
            _Line.Name = "ToolMenuItemLine";
            _Line.Image = Resources.Line;
            _Line.Click += Clicked;

            _Rectangle.Text = "Rectangle";
            _Rectangle.Name = "ToolMenuItemRectangle";
            _Rectangle.Image = Resources.Rectangle;
            _Rectangle.Click += Clicked;

            _Ellipse.Text = "Ellipse";
            _Ellipse.Name = "ToolMenuItemEllipse";
            _Ellipse.Image = Resources.Ellipse;
            _Ellipse.Click += Clicked;

            _Polygon.Text = "Polygon";
            _Polygon.Name = "ToolMenuItemPolygon";
            _Polygon.Image = Resources.Polygon;
            _Polygon.Click += Clicked;
            
            Text = "Draw";
            // SetState runs only after every item is configured, so the checked marks reflect the
            // draw area's active tool from the start.
            SetToolTipText(null);
            SetState();
        }
        #region CreateToolMenuItems

        /// <summary>
        /// Creates the ToolMenuItems.
        /// </summary>
        protected override void CreateToolMenuItems()
        {
            _Pointer = CreateToolMenuItemDrawPointer();
            _Point = CreateToolMenuItemDrawPoint();
            _Line = CreateToolMenuItemDrawLine();
            _Rectangle = CreateToolMenuItemDrawRectangle();
            _Ellipse = CreateToolMenuItemDrawEllipse();
            _Polygon = CreateToolMenuItemDrawPolygon();
        } 

        #endregion

        #region InsertToolMenuItems

        /// <summary>
        /// Inserts the ToolMenuItems.
        /// </summary>
        protected override void InsertToolMenuItems()
        {
            // Items are added in this fixed order, and any item that was not created is skipped.
            if (_Pointer != null) DropDownItems.Add(_Pointer);
            if (_Point != null) DropDownItems.Add(_Point);
            if (_Line != null) DropDownItems.Add(_Line);
            if (_Rectangle != null) DropDownItems.Add(_Rectangle);
            if (_Ellipse != null) DropDownItems.Add(_Ellipse);
            if (_Polygon != null) DropDownItems.Add(_Polygon);
        } 
        #endregion

        #region ToolMenuItems
        /// <summary>
        /// Creates the tool menu item draw pointer.
        /// </summary>
        /// <returns></returns>
        public  ToolStripMenuItem CreateToolMenuItemDrawPointer()
        {
            return new ToolStripMenuItem();
        }

        /// <summary>
        /// Creates the tool menu item draw point.
        /// </summary>
        /// <returns></returns>
        public  ToolStripMenuItem CreateToolMenuItemDrawPoint()
        {
            return new ToolStripMenuItem();
        }

        /// <summary>
        /// Creates the tool menu item draw line.
        /// </summary>
        /// <returns></returns>
        public ToolStripMenuItem CreateToolMenuItemDrawLine()
        {
            return new ToolStripMenuItem();
        }

        /// <summary>
        /// Creates the tool menu item draw rectangle.
        /// </summary>
        /// <returns></returns>
        public ToolStripMenuItem CreateToolMenuItemDrawRectangle()
        {
            return new ToolStripMenuItem();
        }

        /// <summary>
        /// Creates the tool menu item draw ellipse.
        /// </summary>
        /// <returns></returns>
        public ToolStripMenuItem CreateToolMenuItemDrawEllipse()
        {
            return new ToolStripMenuItem();
        }

        /// <summary>
        /// Creates the tool menu item draw polygon.
        /// </summary>
        /// <returns></returns>
        public ToolStripMenuItem CreateToolMenuItemDrawPolygon()
        {
            return new ToolStripMenuItem();
        }
        #endregion

        /// <summary>
        /// Releases the resources used by the menu item.
        /// </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            // A repeated dispose returns at once. The draw area reference is dropped so this item
            // no longer holds on to it.
            if (IsDisposed) return;
            _vDrawArea = null;
            base.Dispose(disposing);
        }

        /// <summary>
        /// Clicked the specified sender.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        protected override void Clicked(object sender, System.EventArgs e)
        {
            // Without a draw area a click changes nothing.
            if (DrawAreaBase.IsNullOrEmpty(_vDrawArea)) return;
            // evaluate witch one is clicked
            if (sender == ToolMenuItemDrawPointer)
            {
                _vDrawArea.ActiveTool = DrawToolType.Pointer;
            
			}
            else if (sender == ToolMenuItemDrawPoint)
            {
                _vDrawArea.ActiveTool = DrawToolType.DrawPoint;
            }
            else if (sender == ToolMenuItemDrawLine)
            {
                _vDrawArea.ActiveTool = DrawToolType.DrawLine;
            }
            else if (sender == ToolMenuItemDrawRectangle)
            {
                _vDrawArea.ActiveTool = DrawToolType.DrawRect;
            }
            else if (sender == ToolMenuItemDrawEllipse)
            {
                _vDrawArea.ActiveTool = DrawToolType.DrawEllipse;
            }
            else if (sender == ToolMenuItemDrawPolygon)
            {
                _vDrawArea.ActiveTool = DrawToolType.DrawPolygon;
            }
        }

        /// <summary>
        /// Sets the state.
        /// </summary>
        protected override void SetState()
        {
            // SetState may be called before the items exist. Only _Pointer is checked, so all
            // items are assumed to be created together.
            if (_Pointer == null) return;
            ToolMenuItemDrawPointer.Enabled = Enabled;
            ToolMenuItemDrawPoint.Enabled = Enabled;
            ToolMenuItemDrawLine.Enabled = Enabled;
            ToolMenuItemDrawRectangle.Enabled = Enabled;
            ToolMenuItemDrawEllipse.Enabled = Enabled;
            ToolMenuItemDrawPolygon.Enabled = Enabled;

            // When disabled, every check mark is cleared, so no tool is shown as active.
            if (Enabled == false)
            {
                ToolMenuItemDrawPointer.Checked = false;
                ToolMenuItemDrawPoint.Checked = false;
                ToolMenuItemDrawLine.Checked = false;
                ToolMenuItemDrawRectangle.Checked = false;
                ToolMenuItemDrawEllipse.Checked = false;
                ToolMenuItemDrawPolygon.Checked = false;
            }
            else
            {
                // At most one item is checked, the one matching the active tool. If the active
                // tool is none of these, no item is checked.
                ToolMenuItemDrawPointer.Checked = (_vDrawArea.ActiveTool == DrawToolType.Pointer);
                ToolMenuItemDrawPoint.Checked = (_vDrawArea.ActiveTool == DrawToolType.DrawPoint);
                ToolMenuItemDrawLine.Checked = (_vDrawArea.ActiveTool == DrawToolType.DrawLine);
                ToolMenuItemDrawRectangle.Checked = (_vDrawArea.ActiveTool == DrawToolType.DrawRect);
                ToolMenuItemDrawEllipse.Checked = (_vDrawArea.ActiveTool == DrawToolType.DrawEllipse);
                ToolMenuItemDrawPolygon.Checked = (_vDrawArea.ActiveTool == DrawToolType.DrawPolygon);
            }
        }

		/// <summary>
		/// Raises the <see cref="E:EnabledChanged"/> event.
		/// </summary>
		/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
		protected override void OnEnabledChanged(System.EventArgs e)
		{
			base.OnEnabledChanged(e);
		}

        #region Propertys

        /// <summary>
        /// Gets a value indicating whether this Button is Enabled.
        /// </summary>
        public override bool Enabled
        {
            // Enabled is derived rather than stored: it is false whenever there is no draw area or
            // the area is read-only.
            get
            {
                if (DrawAreaBase.IsNullOrEmpty(_vDrawArea)) return false;
                if (_vDrawArea.ReadOnly) return false;

                return true;
            }
        }

        /// <summary>
        /// Gets the pointer.
        /// </summary>
        /// <value>The pointer.</value>
        public ToolStripMenuItem ToolMenuItemDrawPointer
        {
            get { return _Pointer; }
        }

        /// <summary>
        /// Gets the DrawPoint.
        /// </summary>
        /// <value>The DrawPoint.</value>
        public ToolStripMenuItem ToolMenuItemDrawPoint
        {
            get { return _Point; }
        }

        /// <summary>
        /// Gets the DrawLine.
        /// </summary>
        /// <value>The DrawLine.</value>
        public ToolStripMenuItem ToolMenuItemDrawLine
        {
            get { return _Line; }
        }

        /// <summary>
        /// Gets the DrawRectangle.
        /// </summary>
        /// <value>The DrawRectangle.</value>
        public ToolStripMenuItem ToolMenuItemDrawRectangle
        {
            get { return _Rectangle; }
        }

        /// <summary>
        /// Gets the DrawEllipse.
        /// </summary>
        /// <value>The DrawEllipse.</value>
        public ToolStripMenuItem ToolMenuItemDrawEllipse
        {
            get { return _Ellipse; }
        }

        /// <summary>
        /// Gets the DrawPolygon.
        /// </summary>
        /// <value>The DrawPolygon.</value>
        public ToolStripMenuItem ToolMenuItemDrawPolygon
        {
            get { return _Polygon; }
        }

        /// <summary>
        /// Gets the draw area.
        /// </summary>
        /// <value>The draw area.</value>
        public DrawAreaBase DrawArea
        {
            get { return _vDrawArea; }
        }
        #endregion
    }
}
