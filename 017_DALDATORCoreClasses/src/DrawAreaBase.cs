using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Security.Permissions;
using System.Windows.Forms;
using DALDATOR.Core;
using DALDATOR.Core.Enums;
using DALDATOR.Core.EventArgs;
using DALDATOR.Core.INTERFACEs;

namespace DALDATOR.Core.Classes
{
    /// <summary>
    /// The base class for IDrawArea instances.
    /// Provides base implementation of all methods necessary to qualify as a IDrawArea.
    /// </summary>
    [DebuggerDisplay("{ToString}")]
    [DefaultEvent("_EDrawObjectEditted")]
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class DrawAreaBase : PictureBox, IDrawAreaBase
    {

        #region Class variables

        const string _ConstCopiedDrawObjectIdentifier = "IDrawObject";

        private DrawList _DrawListTemplate;
        private DrawPoint _DrawPointTemplate;
        private DrawLabel _DrawLabelTemplate;
        private DrawRectangle _DrawRectangleTemplate;
        private DrawLine _DrawLineTemplate;
        private DrawPolygon _DrawPolygonTemplate;
        private DrawEllipse _DrawEllipseTemplate;
        private bool _ReadOnly = false;

        private DrawList _gList = null;

        private DrawToolType _vActiveTool;
        private ToolDrawBase[] _vTools;

        private float _vDrawAreaWidthScale;
        private float _vDrawAreaHeightScale;
        private int _vDrawAreaWidthMax;
        private int _vDrawAreaHeightMax;
        private int _vDrawAreaWidthCur;
        private int _vDrawAreaHeightCur;

        private bool _vBottomTopByteArray;

        private Rectangle _vNetRectangle;
        private bool _vDrawNetRectangle;

        ToolCoreDrawingMenuItemDraw _vToolMenuItemDraw;
        ToolCoreDrawingMenuItemEdit _vToolMenuItemEdit;
        ToolKeyboardDraw _vToolKeyboardDraw;
        _ToolContextMenuBase _vToolContextMenu;
        Cursor _vDefaultCursor;

        private System.ComponentModel.Container components;
        #endregion

        /// <summary>
        /// Change Position on selected DrawObjects relativ to the last position
        /// </summary>
        /// <param name="deltaX">X relative coordinate</param>
        /// <param name="deltaY">Y relative coordinate</param>
        public virtual void MoveSelection(int deltaX, int deltaY)
        {
            IDrawObject[] vSelection = this.DrawList.Selection;

            foreach (DrawObject d in this.DrawList.Selection)
                d.Move(deltaX, deltaY);

            OnDrawObjectEditted(new DrawObjectEdittedEventArgs(vSelection, DrawObjectHandlingType.Move));
            vSelection = null;

            Refresh();
        }

        #region Eventhandling
        private void DrawArea_Paint(object sender, PaintEventArgs e)
        {
            setStateDrawObjectFont();

            // Transform the positions of the DrawObjects
            Matrix _pMatrix = new Matrix();
            // Shapes are stored in image (max-size) coordinates; scaling the Graphics by
            // current/max maps them to display pixels. Example: image 800 wide shown at 400 gives
            // scale 0.5, so a shape at x=200 is painted at x=100.
            _pMatrix.Scale(DrawAreaSizeScale.Width, DrawAreaSizeScale.Height);
            e.Graphics.Transform = _pMatrix;

            // Draw all DrawObjects
            if (_gList != null)
            {
                _gList.Draw(e.Graphics);
            }

            // Draw the Net-Selection-Rectangle
            DrawNetSelection(e.Graphics);

            // Raise the event, that the DrawObjects have been drawn
            OnDrawObjectPaint(new DrawObjectPaintEventArgs(this.DrawList.Items, e));
        }

        private void DrawArea_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                e = ScaleMouseEventArgs(e);

                // A negative tool value means no tool is active; indexing the tools array with it
                // would throw.
                if ((int)_vActiveTool < 0) return;

                _vTools[(int)_vActiveTool].OnMouseDown(this, e);
            }
        }

        private void DrawArea_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // Moves with no button pressed still reach the tool so it can update the cursor while
            // hovering.
            if (e.Button == MouseButtons.Left || e.Button == MouseButtons.None)
            {
                // Read-only areas ignore hover and drag so tools cannot change cursors or shapes.
                if (ReadOnly) return;

                e = ScaleMouseEventArgs(e);

                if ((int)_vActiveTool < 0) return;

                _vTools[(int)_vActiveTool].OnMouseMove(this, e);
            }
            else
            {
                // Any other button restores the drawing cursor and is not passed on to the tool.
                Cursor = DefaultDrawingCursor;
                return;
            }
        }

        private void DrawArea_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                e = ScaleMouseEventArgs(e);

                if ((int)_vActiveTool < 0) return;

                _vTools[(int)_vActiveTool].OnMouseUp(this, e);
            }
        }

        private void DrawArea_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                EditShowPropertiesDialog();
            }
        }

        /// <summary>
        /// Mouse positions arrive in display pixels and are divided by the scale to get image
        /// coordinates, the inverse of the paint transform. Example: scale 0.5 and a click at x=100
        /// gives x=200. The cast truncates toward zero, so fractional positions round down.
        /// </summary>
        private MouseEventArgs ScaleMouseEventArgs(MouseEventArgs e)
        {
            // The scale is never zero here because SetDrawAreaSizeScale rejects zero and negative
            // factors and the constructor starts at 1.0.
            int scaledX = (int)(e.X / DrawAreaSizeScale.Width);
            int scaledY = (int)(e.Y / DrawAreaSizeScale.Height);
            return new MouseEventArgs(e.Button, e.Clicks, scaledX, scaledY, e.Delta);
        }

        private void DrawArea_Resize(object sender, System.EventArgs e)
        {
            SetDrawAreaSizeCur(this.Width, this.Height);
        }

        private void HandleCopyException(Exception ex)
        {
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
        #endregion

        #region Creation Management
        /// <summary>
        /// Creates a new DrawList instance.
        /// </summary>
        /// <returns>A new DrawList instance.</returns>
        protected internal DrawList CreateDrawList()
        {
            // The getter creates a default instance whenever the field is null, so this check
            // cannot succeed through the getter.
            if (DrawListTemplate == null) return null;

            // Activator needs a public parameterless constructor on the template's runtime type,
            // or it throws.
            return (DrawList)Activator.CreateInstance(DrawListTemplate.GetType());
        }
        /// <summary>
        /// The DrawList instance to use as a template when creating new instances.
        /// If the DrawList has a parameterless public constructor you do not need to set
        /// this property explicitly. If you want a predefined DrawList to be used when
        /// creating new DrawArea you must set this property to that instance first.
        /// </summary>
        public DrawList DrawListTemplate
        {
            get
            {
                if (_DrawListTemplate == null) _DrawListTemplate = new DrawList();

                return _DrawListTemplate;
            }
            set
            {
                _DrawListTemplate = value;

                // Changing the template replaces the working list with a fresh, empty instance of
                // the template's type, and the existing shapes are dropped. The new instance is
                // created by type only, so no state is copied from the template instance.
                _gList = CreateDrawList();
            }
        }

        /// <summary>
        /// Creates a new DrawPoint instance.
        /// </summary>
        /// <returns>A new DrawPoint instance.</returns>
        protected internal DrawPoint CreateDrawPoint(int x, int y)
        {
            if (DrawPointTemplate == null) return null;
            // Only the template's runtime type is used and its property values are not copied; the
            // new point is then set to the given coordinates.
            DrawPoint _tmp = (DrawPoint)Activator.CreateInstance(DrawPointTemplate.GetType());

            if (_tmp == null) return null;

            _tmp.SetPoint(x, y);
            return _tmp;
        }
        /// <summary>
        /// The DrawPoint instance to use as a template when creating new instances.
        /// If the DrawPoint has a parameterless public constructor you do not need to set
        /// this property explicitly. If you want a predefined DrawPoint to be used when
        /// creating new DrawPoints you must set this property to that instance first.
        /// </summary>
        public DrawPoint DrawPointTemplate
        {
            get
            {
                if (_DrawPointTemplate == null) _DrawPointTemplate = new DrawPoint();

                return _DrawPointTemplate;
            }
            set
            {
                _DrawPointTemplate = value;
            }
        }

        /// <summary>
        /// Creates a new DrawLabel instance.
        /// </summary>
        /// <returns>A new DrawLabel instance.</returns>
        protected internal DrawLabel CreateDrawLabel(int x, int y)
        {
            if (DrawLabelTemplate == null) return null;
            DrawLabel _tmp = (DrawLabel)Activator.CreateInstance(DrawLabelTemplate.GetType());

            if (_tmp == null) return null;

            _tmp.SetPoint(x, y);
            return _tmp;
        }
        /// <summary>
        /// The DrawLabel instance to use as a template when creating new instances.
        /// If the DrawLabel has a parameterless public constructor you do not need to set
        /// this property explicitly. If you want a predefined DrawLabel to be used when
        /// creating new DrawLabels you must set this property to that instance first.
        /// </summary>
        public DrawLabel DrawLabelTemplate
        {
            get
            {
                if (_DrawLabelTemplate == null) _DrawLabelTemplate = new DrawLabel();

                return _DrawLabelTemplate;
            }
            set
            {
                _DrawLabelTemplate = value;
            }
        }

        /// <summary>
        /// Creates a new DrawRectangle instance.
        /// </summary>
        /// <returns>A new DrawRectangle instance.</returns>
        protected internal DrawRectangle CreateDrawRectangle(int x, int y, int width, int height)
        {
            if (DrawRectangleTemplate == null) return null;

            DrawRectangle _tmp = (DrawRectangle)Activator.CreateInstance(DrawRectangleTemplate.GetType());

            if (_tmp == null) return null;

            _tmp.SetRectangle(x, y, width, height);
            return _tmp;
        }

        /// <summary>
        /// The DrawRectangle instance to use as a template when creating new instances.
        /// If the DrawRectangle has a parameterless public constructor you do not need to set
        /// this property explicitly. If you want a predefined DrawRectangle to be used when
        /// creating new DrawRectangles you must set this property to that instance first.
        /// </summary>
        public DrawRectangle DrawRectangleTemplate
        {
            get
            {
                if (_DrawRectangleTemplate == null) _DrawRectangleTemplate = new DrawRectangle();

                return _DrawRectangleTemplate;
            }
            set
            {
                _DrawRectangleTemplate = value;
            }
        }

        /// <summary>
        /// Creates a new DrawLine instance.
        /// </summary>
        /// <returns>A new DrawLine instance.</returns>
        protected internal DrawLine CreateDrawLine(int x1, int y1, int x2, int y2)
        {
            if (DrawLineTemplate == null) return null;

            DrawLine _tmp = (DrawLine)Activator.CreateInstance(DrawLineTemplate.GetType());

            if (_tmp == null) return null;

            _tmp.SetLine(x1, y1, x2, y2);
            return _tmp;
        }
        /// <summary>
        /// The DrawLine instance to use as a template when creating new instances.
        /// If the DrawLine has a parameterless public constructor you do not need to set
        /// this property explicitly. If you want a predefined DrawLine to be used when
        /// creating new DrawLines you must set this property to that instance first.
        /// </summary>
        public DrawLine DrawLineTemplate
        {
            get
            {
                if (_DrawLineTemplate == null) _DrawLineTemplate = new DrawLine();

                return _DrawLineTemplate;
            }
            set
            {
                _DrawLineTemplate = value;
            }
        }

        /// <summary>
        /// Creates a new DrawPolygon instance.
        /// </summary>
        /// <returns>A new DrawPolygon instance.</returns>
        protected internal DrawPolygon CreateDrawPolygon(int x1, int y1, int x2, int y2)
        {
            if (DrawPolygonTemplate == null) return null;

            DrawPolygon _tmp = (DrawPolygon)Activator.CreateInstance(DrawPolygonTemplate.GetType());

            if (_tmp == null) return null;

            _tmp.SetPolygon(x1, y1, x2, y2);
            return _tmp;
        }
        /// <summary>
        /// The DrawPolygon instance to use as a template when creating new instances.
        /// If the DrawPolygon has a parameterless public constructor you do not need to set
        /// this property explicitly. If you want a predefined DrawPolygon to be used when
        /// creating new DrawPolygons you must set this property to that instance first.
        /// </summary>
        public DrawPolygon DrawPolygonTemplate
        {
            get
            {
                if (_DrawPolygonTemplate == null) _DrawPolygonTemplate = new DrawPolygon();

                return _DrawPolygonTemplate;
            }
            set
            {
                _DrawPolygonTemplate = value;
            }
        }

        /// <summary>
        /// Creates a new DrawEllipse instance.
        /// </summary>
        /// <returns>A new DrawEllipse instance.</returns>
        protected internal DrawEllipse CreateDrawEllipse(int x1, int y1, int x2, int y2)
        {
            if (DrawEllipseTemplate == null) return null;
            DrawEllipse _tmp = (DrawEllipse)Activator.CreateInstance(DrawEllipseTemplate.GetType());

            if (_tmp == null) return null;

            _tmp.SetEllipse(x1, y1, x2, y2);
            return _tmp;
        }
        /// <summary>
        /// The DrawEllipse instance to use as a template when creating new instances.
        /// If the DrawEllipse has a parameterless public constructor you do not need to set
        /// this property explicitly. If you want a predefined DrawEllipse to be used when
        /// creating new DrawEllipses you must set this property to that instance first.
        /// </summary>
        public DrawEllipse DrawEllipseTemplate
        {
            get
            {
                if (_DrawEllipseTemplate == null) _DrawEllipseTemplate = new DrawEllipse();

                return _DrawEllipseTemplate;
            }
            set
            {
                _DrawEllipseTemplate = value;
            }
        }
        #endregion

        #region This
        /// <summary>
        /// Initializes a new instance of the DrawArea class.
        /// </summary>
        public DrawAreaBase()
            : base()
        {
            components = null;

            // This call is required by the Win Form Designer.
            InitializeComponent();

            _vDrawNetRectangle = false;
            // The cursor current at construction becomes the one restored when a non-left button
            // is used during a move.
            DefaultDrawingCursor = Cursor;

            // Set all the flags
            SetStyle(ControlStyles.UserPaint, true);
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.DoubleBuffer, true);

            _vActiveTool = DrawToolType.Pointer;
            // Assigning the template to itself runs the setter, which creates the initial DrawList
            // from the template's type; without it the DrawList stays null.
            DrawListTemplate = DrawListTemplate;

            // Initialize the different Tool-Classes
            _vTools = new ToolDrawBase[7];
            _vTools[(int)DrawToolType.Pointer] = new ToolDrawPointer();
            _vTools[(int)DrawToolType.Label] = new ToolDrawLabel();
            _vTools[(int)DrawToolType.Rectangle] = new ToolDrawRectangle();
            _vTools[(int)DrawToolType.Ellipse] = new ToolDrawEllipse();
            _vTools[(int)DrawToolType.Line] = new ToolDrawLine();
            _vTools[(int)DrawToolType.Polygon] = new ToolDrawPolygon();
            _vTools[(int)DrawToolType.Point] = new ToolDrawPoint();

            // Set MOCK values for area size
            _vDrawAreaWidthMax = -1;
            _vDrawAreaHeightMax = -1;
            SetDrawAreaSizeMax(new Size(), false);

            // Set the standard scale
            _vDrawAreaWidthScale = -1.0F;
            _vDrawAreaHeightScale = -1.0F;
            SetDrawAreaSizeScale(1.0F, 1.0F);

            // Attach MouseMenu for Edit items
            SetToolMenuItemDraw(new ToolCoreDrawingMenuItemDraw(this));
            SetToolMenuItemEdit(new ToolCoreDrawingMenuItemEdit(this));

            // Set the keyboard action tool
            SetToolKeyboardDraw(new ToolKeyboardDraw(null, this));

            // Deconstructor for the Object this DrawArea belongs to
            Disposed += new EventHandler(DrawArea_Dispose);

            ParentChanged += new EventHandler(DrawArea_ParentChanged);
        }
        #endregion

        #region Class events

        private void DrawArea_Dispose(object sender, System.EventArgs e)
        {
            // Disposed fires after disposal, so IsDisposed is normally already true here and this
            // early return skips the cleanup below.
            if (IsDisposed) return;

            DrawList.Dispose();

            foreach (ToolDrawBase vTool in Tools)
                vTool.Dispose();

            if (ToolCoreDrawingMenuItemDraw != null)
                ToolCoreDrawingMenuItemDraw.Dispose();
            if (ToolCoreDrawingMenuItemEdit != null)
                ToolCoreDrawingMenuItemEdit.Dispose();

            if (ToolKeyboardDraw != null)
                ToolKeyboardDraw.Dispose();

            if (ToolContextMenu != null)
                ToolContextMenu.Dispose();

        }

        private void DrawArea_ParentChanged(object sender, System.EventArgs e)
        {
            // Only the exact base type passes this check; derived types leave at once.
            if (GetType().Name != typeof(DrawAreaBase).Name) return;
            if (IsDisposed) return;
        }

        #endregion

        /// <summary>
        /// Show the object in an readable format
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            if (DrawList == null) return base.ToString();
            else
                return DrawList.ToString();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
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
            this.SuspendLayout();
            // 
            // DrawArea
            // 
            this.BackgroundImageLayout = ImageLayout.Stretch;
            this.Name = DALDATOR.Core.Classes.DALDATORClassInfo.GetNextAvailableClassName(GetType());
            this.Paint += new PaintEventHandler(this.DrawArea_Paint);
            this.MouseMove += new MouseEventHandler(this.DrawArea_MouseMove);
            this.MouseDown += new MouseEventHandler(this.DrawArea_MouseDown);
            this.MouseUp += new MouseEventHandler(this.DrawArea_MouseUp);
            this.MouseDoubleClick += new MouseEventHandler(this.DrawArea_MouseDoubleClick);
            this.Resize += new EventHandler(this.DrawArea_Resize);
            this.ResumeLayout(false);
        }
        #endregion


        #region Menu Management
        /// <summary>
        /// Sets a new ToolCoreDrawingMenuItemDraw instance that handles the Draw-Menu
        /// </summary>
        /// <param name="value">The new instance.</param>
        public virtual void SetToolMenuItemDraw(ToolCoreDrawingMenuItemDraw value)
        {
            if (_vToolMenuItemDraw != null && !_vToolMenuItemDraw.IsDisposed)
            {
                this._vToolMenuItemDraw.Dispose();
            }
            _vToolMenuItemDraw = value;
        }

        public virtual ToolCoreDrawingMenuItemDraw ToolCoreDrawingMenuItemDraw { get { return _vToolMenuItemDraw; } }

        /// <summary>
        /// Sets a new ToolCoreDrawingMenuItemEdit instance that handles the Edit-Menu
        /// </summary>
        /// <param name="value">The new instance.</param>
        public virtual void SetToolMenuItemEdit(ToolCoreDrawingMenuItemEdit value)
        {
            if (_vToolMenuItemEdit != null && !_vToolMenuItemEdit.IsDisposed)
            {
                this._vToolMenuItemEdit.Dispose();
            }
            _vToolMenuItemEdit = value;
        }

        public virtual ToolCoreDrawingMenuItemEdit ToolCoreDrawingMenuItemEdit
        {
            get
            {
                return _vToolMenuItemEdit;
            }
        }

        /// <summary>
        /// Sets a new ToolKeyboardDraw instance that handles the Keyboard-Tool
        /// </summary>
        /// <param name="value">The new instance.</param>
        public virtual void SetToolKeyboardDraw(ToolKeyboardDraw value)
        {
            if (_vToolKeyboardDraw != null)
                if (!_vToolKeyboardDraw.IsDisposed)
                    this._vToolKeyboardDraw.Dispose();

            _vToolKeyboardDraw = value;
        }
        public virtual ToolKeyboardDraw ToolKeyboardDraw { get { return _vToolKeyboardDraw; } }

        /// <summary>
        /// The actual cursor to show when drawing
        /// </summary>
        public Cursor DefaultDrawingCursor
        {
            get
            {
                return _vDefaultCursor;
            }
            set
            {
                _vDefaultCursor = value;
            }
        }
        /// <summary>
        /// Sets a new _ToolContextMenuBase instance that handles an own context menu for the
        /// current draw area
        /// </summary>
        /// <param name="value">The new instance.</param>
        public virtual void SetToolContextMenu(_ToolContextMenuBase value)
        {
            if (_vToolContextMenu != null && !_vToolContextMenu.IsDisposed)
            {
                this._vToolContextMenu.Dispose();
            }
            _vToolContextMenu = value;
        }

        public virtual _ToolContextMenuBase ToolContextMenu { get { return _vToolContextMenu; } }


        /// <summary>
        /// Net Rectangle
        /// </summary>
        public Rectangle NetRectangle { get { return _vNetRectangle; } set { _vNetRectangle = value; } }


        /// <summary>
        /// Returns true if the clipboard can handle IDrawable data.
        /// </summary>
        public virtual bool ClipboardCopyed
        {
            get
            {
                IDataObject dataObj = Clipboard.GetDataObject();
                if (dataObj == null) return false;

                foreach (string sFormat in dataObj.GetFormats())
                {
                    if (sFormat != null && sFormat.IndexOf(ClipboardIdenentifier) > -1)
                    {
                        return true;
                    }
                }

                return false;
            }
        }

        /// <summary>
        /// The identifier for IDrawable data in the clipboard.
        /// </summary>
        protected virtual string ClipboardIdenentifier
        {
            get
            {
                return _ConstCopiedDrawObjectIdentifier;
            }
        }
        /// <summary>
        /// The DrawObjects to copy to the clipboard.
        /// </summary>
        protected virtual IDrawObject[] ClipboardObjects
        {
            get
            {
                return DrawList.Selection;
            }
        }

        #endregion

        /// <summary>
        /// The actual status of drawing the net-rectangle
        /// </summary>
        public bool DrawNetRectangle { get { return _vDrawNetRectangle; } set { _vDrawNetRectangle = value; } }


        /// <summary>
        /// The currently active drawing tool.
        /// </summary>
        public virtual DrawToolType ActiveTool
        {
            get
            {
                return _vActiveTool;
            }
            set
            {
                if (_vActiveTool == value) return;
                _vActiveTool = value;

                OnActiveToolChanged(System.EventArgs.Empty);
            }
        }
        /// <summary>
        /// The array of ITool instances available to the user.
        /// </summary>
        public virtual ToolDrawBase[] Tools
        {
            get
            {
                return _vTools;
            }
        }

        /// <summary>
        /// Returns the bestsized DrawAreaSize initialized by the Init-Methods
        /// </summary>
        public System.Drawing.Size DrawAreaSizeMax { get { return new Size(_vDrawAreaWidthMax, _vDrawAreaHeightMax); } }
        /// <summary>
        /// Returns the actualy DrawAreaSize initialized by the Init-Methods
        /// </summary>
        public System.Drawing.Size DrawAreaSizeCur { get { return new Size(_vDrawAreaWidthCur, _vDrawAreaHeightCur); } }
        /// <summary>
        /// Returns the actual Byte-Array Representation State of DrawArea
        /// </summary>
        public bool BottomTopByteArray { get { return _vBottomTopByteArray; } }

        /// <summary>
        /// Returns the actual WidthScale and HeightScale
        /// </summary>
        public System.Drawing.SizeF DrawAreaSizeScale { get { return new SizeF(_vDrawAreaWidthScale, _vDrawAreaHeightScale); } }

        /// <summary>
        /// A null assignment is ignored, so the area always keeps its current list. A new list
        /// replaces the old one, and the old list is then disposed, so the caller hands ownership
        /// of the new list to the area.
        /// </summary>
        public virtual IDrawList DrawList { [DebuggerNonUserCode]get { return _gList; } set { if (value == null) { } else { DrawList _tgList = _gList; _gList = (DrawList)value; _tgList.Dispose(); _gList = (DrawList)value; } } }

        #region Easy Object Access
        /// <summary>
        /// Sets the read-only state of the draw area and all its DrawObjects
        /// </summary>
        public virtual void SetReadOnly(bool value)
        {
            _ReadOnly = value;

            foreach (IDrawObject d in this.DrawList.Items)
                d.SetReadOnly(ReadOnly);
        }
        /// <summary>
        /// The read-only state of the draw area
        /// </summary>
        public virtual bool ReadOnly { get { return _ReadOnly; } }
        /// <summary>
        /// Applies the read-only state to the created DrawObjects and raises the created event
        /// </summary>
        /// <param name="e"></param>
        internal virtual void OnDrawObjectCreatedHandler(DrawObjectCreatedEventArgs e)
        {
            if (e.DrawObjects == null || e.DrawObjects.Length == 0) return;
            foreach (IDrawObject d in e.DrawObjects)
                d.SetReadOnly(ReadOnly);

            OnDrawObjectCreated(e);
        }


        #endregion

        #region Draw area size management
        /// <summary>
        /// Creates the scaling factor for the selected picture size and the draw area size. Use this method only by your own
        /// if you know how things work in DrawArea !!!! Otherwise you can simply use this code:
        /// 
        /// _DrawArea.SetDrawAreaSizeMax(_picturebox.Image.Size, true);
        /// _DrawArea.SetDrawAreaSizeCur(_DrawAreaDrawImageStretch.Width, _DrawAreaDrawImageStretch.Height);
        /// </summary>
        /// <param name="vSize">The Max-Size of the DrawArea</param>
        /// <param name="vBottomTop">True = The pixel-array is oriented from left to right.
        ///                          False = It's oriented from bottom to top</param>
        public virtual void SetDrawAreaSizeMax(System.Drawing.Size vSize, bool vBottomTop)
        {
            SetDrawAreaSizeMax(vSize.Width, vSize.Height, vBottomTop);
        }

        /// <summary>
        /// Creates the scaling factor for the selected picture size and the draw area size. Use this method only by your own
        /// if you know how things work in DrawArea !!!! Otherwise you can simply use this code:
        ///
        /// _DrawArea.SetDrawAreaSizeMax(_picturebox.Image.Size, true);
        /// _DrawArea.SetDrawAreaSizeCur(_DrawAreaDrawImageStretch.Width, _DrawAreaDrawImageStretch.Height);
        /// </summary>
        /// <param name="vWidth">The maximal width of the DrawArea object</param>
        /// <param name="vHeight">The maximal height of the DrawArea object</param>
        /// <param name="vBottomTop">True = The pixel-array is oriented from left to right.
        ///                          False = It's oriented from bottom to top</param>
        public virtual void SetDrawAreaSizeMax(int vWidth, int vHeight, bool vBottomTop)
        {
            // The orientation flag is stored even when the size is rejected below.
            _vBottomTopByteArray = vBottomTop;

            // Zero or negative sizes are ignored, so the previous max size and scale remain in
            // effect.
            if ((vWidth == 0) || (vWidth < 0))
            {
                return;
            }
            if ((vHeight == 0) || (vHeight < 0))
            {
                return;
            }

            // An unchanged size skips recomputing the scale, which avoids a redundant refresh.
            if ((_vDrawAreaWidthMax == vWidth) && (_vDrawAreaHeightMax == vHeight)) return;

            _vDrawAreaWidthMax = vWidth;
            _vDrawAreaHeightMax = vHeight;
            CreateDrawAreaSizeScale();
        }

        /// <summary>
        /// Creates the scaling factor for the selected picture size and the draw area size. Use this method only by your own
        /// if you know how things work in DrawArea !!!! Otherwise you can simply use this code:
        ///
        /// _DrawArea.SetDrawAreaSizeMax(_picturebox.Image.Size, true);
        /// _DrawArea.SetDrawAreaSizeCur(_DrawAreaDrawImageStretch.Width, _DrawAreaDrawImageStretch.Height);
        /// </summary>
        /// <param name="vWidth">The current width of the DrawArea object</param>
        /// <param name="vHeight">The current height of the DrawArea object</param>
        public virtual void SetDrawAreaSizeCur(int vWidth, int vHeight)
        {
            if ((vWidth == 0) || (vWidth < 0))
            {
                return;
            }
            if ((vHeight == 0) || (vHeight < 0))
            {
                return;
            }

            // An unchanged size skips recomputing, so repeated Resize events with the same size do
            // nothing.
            if ((vWidth == _vDrawAreaWidthCur) && (vHeight == _vDrawAreaHeightCur)) return;

            _vDrawAreaWidthCur = vWidth;
            _vDrawAreaHeightCur = vHeight;
            CreateDrawAreaSizeScale();
        }

        /// <summary>
        /// The scale is current/max for each axis. Example: image 1000x500 shown at 500x500 gives
        /// 0.5 horizontally and 1.0 vertically. Nothing happens until both sizes are positive.
        /// </summary>
        private void CreateDrawAreaSizeScale()
        {
            // Get the actualy size of DrawArea
            System.Drawing.Size _vDrawAreaSizeMax = DrawAreaSizeMax;
            // Get the actualy size of DrawArea Default-Size
            System.Drawing.Size _vDrawAreaSizeCur = DrawAreaSizeCur;

            if (_vDrawAreaSizeMax.Width == 0 || _vDrawAreaSizeMax.Width < 0) return;
            if (_vDrawAreaSizeMax.Height == 0 || _vDrawAreaSizeMax.Height < 0) return;
            if (_vDrawAreaSizeCur.Width == 0 || _vDrawAreaSizeCur.Width < 0) return;
            if (_vDrawAreaSizeCur.Height == 0 || _vDrawAreaSizeCur.Height < 0) return;

            // Calculate the factors for each the width
            float _vSizeFactorWidth = (float)_vDrawAreaSizeCur.Width / (float)_vDrawAreaSizeMax.Width;
            float _vSizeFactorHeight = (float)_vDrawAreaSizeCur.Height / (float)_vDrawAreaSizeMax.Height;

            // Set the scale factors in DrawArea
            SetDrawAreaSizeScale(_vSizeFactorWidth, _vSizeFactorHeight);
        }

        private void SetDrawAreaSizeScale(float vWidthScale, float vHeightScale)
        {
            if ((vWidthScale == 0.0F) || (vWidthScale < 0.0F))
            {
                return;
            }
            if ((vHeightScale == 0.0F) || (vHeightScale < 0.0F))
            {
                return;
            }

            // An unchanged scale skips the smoothing update and the repaint.
            if ((_vDrawAreaWidthScale == vWidthScale) && (_vDrawAreaHeightScale == vHeightScale)) { return; }

            // Without a DrawList or items the new scale is not stored, so the old scale stays in
            // use.
            if (this.DrawList == null) return;
            IDrawObject[] TargetObjects = this.DrawList.Items;
            if (TargetObjects == null) return;

            foreach (DrawObject d in TargetObjects)
            {
                // At exactly 1:1 the shapes map straight to pixels, so fast smoothing is used; any
                // other scale uses anti-aliasing to soften resampled edges.
                if ((vWidthScale == 1.0F) && (vHeightScale == 1.0F))
                    d.gSmoothingMode = SmoothingMode.HighSpeed;
                else
                    d.gSmoothingMode = SmoothingMode.AntiAlias;
            }

            _vDrawAreaWidthScale = vWidthScale;
            _vDrawAreaHeightScale = vHeightScale;
            RefreshSync();
        }


        /// <summary>
        /// Refresh must run on the UI thread; other threads marshal through Invoke. If no handle
        /// exists yet, the call from another thread is dropped without a repaint.
        /// </summary>
        private void RefreshSync()
        {
            if (this.InvokeRequired)
            {
                if (this.IsHandleCreated)
                {
                    // Invoke call for Delegate
                    Invoke((System.Threading.ThreadStart)delegate ()
                    {
                        RefreshSync();
                    });
                }
            }
            else Refresh();

        }

        /// <summary>
        /// Set the DrawArea to DrawMode Dirty to start a redraw for the PixelArrays 
        /// </summary>
        public virtual void SetDirty()
        {
            if (Tools != null)
            {
                ToolDrawPointer _vToolDrawPointer = (ToolDrawPointer)Tools[(int)DrawToolType.Pointer];
                // The cast assumes the Pointer slot always holds a ToolDrawPointer. An area
                // selection in progress skips rebuilding the pixel arrays.
                if (_vToolDrawPointer.SelectMode == DrawSelectionMode.Area)
                {
                    // We don't want to create new array positions so let's cut it down here
                    return;
                }
            }

            CreateDrawObjectsPixelArrays();
        }
        #endregion
        #region Public custom region for HDrawArea

        #region Edit Handling

        /// <summary>
        /// Select all objects
        /// </summary>
        public virtual void EditSelectAll()
        {
            if (DrawList != null)
            {
                if (DrawList.SelectAll())
                {
                    this.Refresh();

                    IDrawObject[] vDrawObjectArray = DrawList.Selection;

                    if (vDrawObjectArray != null)
                        OnDrawObjectSelectionChanged(new DrawObjectSelectionChangedEventArgs(vDrawObjectArray));
                }
            }
        }
        /// <summary>
        /// Selects the given objects
        /// </summary>
        /// <param name="vDrawObjectArray"></param>
        public virtual void EditSelectObjects(IDrawObject[] vDrawObjectArray)
        {
            if (vDrawObjectArray == null) { return; }

            if (this.DrawList == null) { return; }

            this.DrawList.SelectObjects(vDrawObjectArray);

            this.Refresh();

            IDrawObject[] vSelection = DrawList.Selection;

            if (vSelection != null)
                OnDrawObjectSelectionChanged(new DrawObjectSelectionChangedEventArgs(vSelection));
        }

        /// <summary>
        /// Unselect all objects
        /// </summary>
        public virtual void EditUnselectAll()
        {
            if (DrawList != null)
            {
                DrawList.UnselectAll();
                this.Refresh();

                IDrawObject[] vDrawObjectArray = DrawList.Selection;

                if (vDrawObjectArray != null)
                    OnDrawObjectSelectionChanged(new DrawObjectSelectionChangedEventArgs(vDrawObjectArray));

            }
        }

        /// <summary>
        /// Delete all objects
        /// </summary>
        public virtual void EditDeleteAll()
        {
            if (DrawList != null)
            {
                // The items are captured before deletion so the deleted event can still report
                // them.
                IDrawObject[] vDrawObjectArray = DrawList.Items;

                if (DrawList.DeleteAll())
                {
                    SetDirty();
                    this.Refresh();

                    if (vDrawObjectArray != null)
                        OnDrawObjectDeleted(new DrawObjectDeletedEventArgs(vDrawObjectArray));
                }
                vDrawObjectArray = null;
            }
        }

        /// <summary>
        /// Delete all selected objects
        /// </summary>
        public virtual bool EditDeleteSelection()
        {
            bool _vResult = false;
            IDrawObject[] vDrawObjectArray = null;

            if (DrawList != null)
            {
                // The selection is captured before deletion so the event can report the removed
                // objects.
                vDrawObjectArray = DrawList.Selection;

                if (DrawList.DeleteSelection())
                {
                    SetDirty();
                    this.Refresh();

                    _vResult = true;
                }
            }

            // Raise the Event that objects has been deleted
            if (_vResult && (vDrawObjectArray != null))
                OnDrawObjectDeleted(new DrawObjectDeletedEventArgs(vDrawObjectArray));

            vDrawObjectArray = null;
            return _vResult;
        }

        /// <summary>
        /// Move selected objects to the front of the draw area
        /// </summary>
        public virtual bool EditMoveSelectedToFront()
        {
            if (DrawList != null)
            {

                if (DrawList.MoveSelectionToFront())
                {
                    SetDirty();
                    this.Refresh();

                    // The selection is read after the move, so the event reports the objects in
                    // their new z-order.
                    OnDrawObjectEditted(new DrawObjectEdittedEventArgs(DrawList.Selection, DrawObjectHandlingType.EditMoveSelectionToFront));

                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Move selected objects to the back of the draw area
        /// </summary>
        public virtual bool EditMoveSelectedToBack()
        {
            if (DrawList != null)
            {
                if (DrawList.MoveSelectionToBack())
                {
                    SetDirty();
                    this.Refresh();

                    OnDrawObjectEditted(new DrawObjectEdittedEventArgs(DrawList.Selection, DrawObjectHandlingType.EditMoveSelectionToBack));

                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Properties of selected object
        /// </summary>
        /// <returns></returns>
        public virtual bool EditShowPropertiesDialog()
        {
            if (DrawList != null)
            {
                if (DrawList.ShowPropertiesDialog(this))
                {
                    SetDirty();
                    this.Refresh();

                    OnDrawObjectEditted(new DrawObjectEdittedEventArgs(DrawList.Selection, DrawObjectHandlingType.EditShowPropertie));

                    return true;
                }
            }

            return false;
        }
        /// <summary>
        /// Adds a new DrawObject and selects it
        /// </summary>
        /// <param name="vDrawObject"></param>
        public virtual void AddNewDrawObject(IDrawObject vDrawObject)
        {
            AddNewDrawObjectArray(new IDrawObject[1] { vDrawObject });
        }
        /// <summary>
        /// Adds new DrawObjects and selects them
        /// </summary>
        /// <param name="vDrawObjectArray"></param>
        public virtual void AddNewDrawObjectArray(IDrawObject[] vDrawObjectArray)
        {
            if (vDrawObjectArray == null) return;


            // The previous selection is cleared so that only the newly added objects end up
            // selected.
            DrawList.UnselectAll();
            // Each element must be a DrawObject or the foreach cast throws. A null element would
            // fail at Selected.
            foreach (DrawObject h in vDrawObjectArray)
            {
                DrawList.Insert(h);
                h.Selected = true;
            }

            OnDrawObjectCreatedHandler(new DrawObjectCreatedEventArgs(vDrawObjectArray));

            // The mouse is captured so the drag that follows, such as placing a pasted shape,
            // keeps reaching this control.
            this.Capture = true;
            SetDirty();
            this.Refresh();

        }
        /// <summary>
        /// Copies the selected objects to the clipboard
        /// </summary>
        /// <returns></returns>
        public virtual bool EditCopy()
        {
            IDrawObject[] Objects = ClipboardObjects;
            if (Objects == null) return false;

            // The DataObject stores the array under a format named after its type (Mono gives a bare
            // array no format); paste relies on that format name containing the identifier. A copy
            // (true) hands paste new objects, not the originals.
            Clipboard.SetDataObject(new DataObject(Objects), true);
            OnDrawObjectEditted(new DrawObjectEdittedEventArgs(Objects, DrawObjectHandlingType.EditCopy));

            return true;
        }

        /// <summary>
        /// Pastes the objects of the clipboard with a random offset
        /// </summary>
        /// <returns></returns>
        public virtual bool EditPaste()
        {
            // Two separate Random instances made in quick succession can share a seed on .NET
            // Framework, so both offsets are often equal. Offsets range from 0 to -49, up and
            // left, so a paste does not land exactly on the original.
            EditPaste(-new Random().Next(0, 50), -new Random().Next(0, 50));
            return true;
        }

        /// <summary>
        /// Pastes the objects of the clipboard moved by the given offset
        /// </summary>
        /// <param name="vX"></param>
        /// <param name="vY"></param>
        public virtual void EditPaste(int vX, int vY)
        {
            int x = vX;
            int y = vY;
            string ClipboardIdentifierLocal = ClipboardIdenentifier;

            if (ClipboardCopyed)
            {
                IDataObject dataObj = Clipboard.GetDataObject();
                foreach (string sFormat in dataObj.GetFormats())
                {
                    if ((sFormat != null) && (sFormat.IndexOf(ClipboardIdentifierLocal) > -1))
                    {
                        // prüfung ob DrawObjekt[]
                        string[] _SFormatArray = sFormat.Split(Convert.ToChar("."));
                        // The format name is the type's full name, so its last dot-separated part
                        // tells an array ("IDrawObject[]") from a single object.
                        if (_SFormatArray[_SFormatArray.Length - 1] == ClipboardIdentifierLocal + "[]")
                        {
                            IDrawObject[] vDrawObjectArray = GetDrawObjectsFromClipboard(dataObj, sFormat);

                            if (vDrawObjectArray != null)
                            {
                                try
                                {
                                    foreach (DrawObject hdro in vDrawObjectArray)
                                        hdro.Move(x, y);


                                    ((DrawList)DrawList)._vPasting = true;
                                    AddNewDrawObjectArray(vDrawObjectArray);
                                    ((DrawList)DrawList)._vPasting = false;
                                }
                                catch (Exception ex)
                                {
                                    HandleCopyException(ex);
                                }
                            }
                        }
                        else
                        {
                            IDrawObject vRDRo = (IDrawObject)dataObj.GetData(sFormat);
                            if (vRDRo != null)
                            {
                                vRDRo.Move(x, y);
                                AddNewDrawObject(vRDRo);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Reads the DrawObjects of the given format from the clipboard data
        /// </summary>
        /// <param name="vDataObject"></param>
        /// <param name="vFormat"></param>
        /// <returns></returns>
        protected virtual IDrawObject[] GetDrawObjectsFromClipboard(IDataObject vDataObject, string vFormat)
        {
            return (IDrawObject[])vDataObject.GetData(vFormat);
        }

        /// <summary>
        /// Moves the selection one pixel to the right
        /// </summary>
        /// <returns></returns>
        public virtual bool EditMoveSelectionRight()
        {
            return EditMoveSelectionToPosition(1, 0);
        }
        /// <summary>
        /// Moves the selection one pixel to the left
        /// </summary>
        /// <returns></returns>
        public virtual bool EditMoveSelectionLeft()
        {
            return EditMoveSelectionToPosition(-1, 0);
        }
        /// <summary>
        /// Moves the selection one pixel up
        /// </summary>
        public virtual bool EditMoveSelectionUp()
        {
            return EditMoveSelectionToPosition(0, -1);
        }
        public virtual bool EditMoveSelectionDown()
        {
            return EditMoveSelectionToPosition(0, 1);
        }

        /// <summary>
        /// Moves the selection by the given offset
        /// </summary>
        /// <param name="vX"></param>
        /// <param name="vY"></param>
        public virtual bool EditMoveSelectionToPosition(int vX, int vY)
        {
            // The result is decided before moving, so an empty selection returns false and raises
            // no event.
            bool _vResult = (DrawList.Selection.Length > 0) ? true : false;

            foreach (DrawObject dro in DrawList.Selection)
                dro.Move(vX, vY);

            if (_vResult)
            {
                SetDirty();
                this.Refresh();

                // Call OnDrawObjectMoveEndEvent
                OnDrawObjectMoveEnd(new DrawObjectMoveEndEventArgs(DrawList.Selection));
            }
            return _vResult;
        }
        #endregion

        /// <summary>
        /// Gets the index of the specified DrawObject in the DrawList contained by this DrawList object.
        /// </summary>
        /// <param name="vDrawObject">The DrawObject to get the index of.</param>
        /// <returns>The index of the specified DrawObject.</returns>
        public virtual int GetRoiIndex(IDrawObject vDrawObject)
        {
            if (_gList == null) return -1;
            return _gList.IndexOf(vDrawObject);
        }

        /// <summary>
        /// Gets all the objects contained in this DrawList object as an array
        /// of IDrawObject instances.
        /// </summary>
        /// <returns></returns>
        public virtual IDrawObject[] GetDrawObjects()
        {
            if (_gList == null) return null;
            return _gList.Items;
        }
        /// <summary>
        /// Returns true if the value is null.
        /// </summary>
        /// <param name="Value"></param>
        /// <returns></returns>
        public static bool IsNullOrEmpty(DrawAreaBase Value)
        {
            // All three tests are the same null check, so this returns true only for null.
            bool Test1 = (Value == null);
            bool Test2 = (Value == null);
            bool Test3 = (Value == null);
            return ((Test1 && Test2) && Test3);
        }
        #endregion

        #region Save/Load functions
        /// <summary>
        /// Returns a new bitmap of the size of the given image with all DrawObjects drawn on it
        /// </summary>
        /// <param name="vBackgroundImage"></param>
        /// <returns></returns>
        public virtual Bitmap CopyClip(Bitmap vBackgroundImage)
        {
            if (vBackgroundImage == null) return null;
            if (vBackgroundImage.Width <= 0 || vBackgroundImage.Height <= 0) return null;
            if (vBackgroundImage.PixelFormat == System.Drawing.Imaging.PixelFormat.Undefined) return null;

            // Only the size of the input is used. The result is a new, transparent bitmap of that
            // size with the shapes drawn at 1:1, not drawn over the input image.
            vBackgroundImage = new Bitmap(vBackgroundImage.Width, vBackgroundImage.Height);
            Graphics vGraphics = Graphics.FromImage(vBackgroundImage);


            if (_gList != null)
            {
                _gList.Draw(vGraphics);
            }

            // The Graphics is released before returning; the caller owns the returned bitmap.
            vGraphics.Dispose();

            return vBackgroundImage;
        }

        /// <summary>
        /// Copy the draw area to an existing graphics object
        /// </summary>
        /// <param name="g">The graphics object</param>
        /// <param name="vRectangle">The Rectangle to save here</param>
        public virtual void CopyClip(Graphics g, Rectangle vRectangle)
        {
            if (g == null) return;

            System.Drawing.Size vDrawAreaSizeMax = DrawAreaSizeMax;
            System.Drawing.Size vDrawAreaSizeCur = DrawAreaSizeCur;

            // Erzeuge zur Vergrößerung/Verkleinerung der auszuschneidenden Sicht die Matrix
            if (vDrawAreaSizeMax.Width == 0 || vDrawAreaSizeMax.Width < 0) return;
            if (vDrawAreaSizeMax.Height == 0 || vDrawAreaSizeMax.Height < 0) return;
            if (vDrawAreaSizeCur.Width == 0 || vDrawAreaSizeCur.Width < 0) return;
            if (vDrawAreaSizeCur.Height == 0 || vDrawAreaSizeCur.Height < 0) return;

            // The shapes are scaled from image coordinates into the target rectangle. Example:
            // image 1000 wide into a 250 wide rectangle gives 0.25.
            float _vFactorHorizontal = (float)vRectangle.Width / (float)vDrawAreaSizeMax.Width;
            float _vFactorVertical = (float)vRectangle.Height / (float)vDrawAreaSizeMax.Height;

            Matrix m = new Matrix();
            m.Scale(_vFactorHorizontal, _vFactorVertical);

            g.Transform = m;
            // The translation is applied after the scale, so it is given in unscaled units.
            // Dividing by the factor places the origin at the rectangle's corner. Example: X=50
            // with factor 0.25 translates by 200, which is 50 after scaling.
            g.TranslateTransform(vRectangle.X / _vFactorHorizontal, vRectangle.Y / _vFactorVertical);

            CopyClip(g);

            // The transform is reset so the caller's Graphics is not left scaled.
            g.Transform = new Matrix();
            m.Dispose();
        }

        /// <summary>
        /// Copy the draw area to an existing graphics object
        /// </summary>
        /// <param name="g">The graphics object</param>
        public virtual void CopyClip(Graphics g)
        {
            if (g == null) return;
            if (_gList != null)
            {
                _gList.Draw(g);
            }
        }
        /// <summary>
        /// Creates the 2-dimensional pixelcolor-byte-array for each DrawObject if required by resizing the DrawArea stuff
        /// </summary>
        /// <returns></returns>
        public virtual bool CreateDrawObjectsPixelArrays()
        {
            if (DrawList == null) return false;
            if (DrawList.Count == 0) return false;

            int _vCount = DrawList.Count;
            bool _vResult = false;

            for (int i = 0; i < _vCount; i++)
            {
                DrawObject Target = (DrawObject)DrawList[i];
                // Every object is rebuilt at the image size, even after one reports true. The
                // result is true if any object reported a change.
                _vResult |= Target.CreatePixelArrays(Size.Round(DrawAreaSizeMax), BottomTopByteArray);
            }

            return _vResult;
        }

        /// <summary>
        /// Draws the RubberBand (NetSelectionRectangle) on the given Grachics-Object 
        /// </summary>
        /// <param name="g"></param>
        public virtual void DrawNetSelection(Graphics g)
        {
            if (DrawNetRectangle == false) return;
            // NetRectangle is drawn under the paint scale transform, so it must be held in image
            // coordinates.
            ControlPaint.DrawFocusRectangle(g, NetRectangle, Color.Black, Color.Transparent);
        }

        /// <summary>
        /// Returns the righttop DrawObject in the draw area if the mouse click into the area of a DrawObject
        /// </summary>
        /// <param name="vPoint"></param>
        /// <returns></returns>
        public virtual IDrawObject FindDrawObject(System.Drawing.Point vPoint)
        {
            // Assumes DrawList is set; a null list throws here.
            int Count = DrawList.Count;
            for (int o = 0; o < Count; o++)
            {
                // A HitTest value of 0 counts as a hit here. Index 0 is checked first, so the
                // lowest index wins when objects overlap.
                if (DrawList[o].HitTest(vPoint) != 0) continue;
                return DrawList[o];
            }

            return null;
        }
        /// <summary>
        /// Passes the font of the draw area to all DrawObjects
        /// </summary>
        private void setStateDrawObjectFont()
        {
            if (DrawList == null) return;

            // The font is copied to every shape on each paint, so a change to the control's Font
            // shows on the next repaint.
            foreach (DrawObject d in this.DrawList.Items)
                d.Font = this.Font;
        }
        #endregion

        #region Events
        public event IDrawAreaBase._EDrawObjectEdittedEventHandler _EDrawObjectEditted;
        public event IDrawAreaBase._EDrawObjectDeletedEventHandler _EDrawObjectDeleted;
        public event IDrawAreaBase._EDrawObjectCreatedEventHandler _EDrawObjectCreated;
        public event IDrawAreaBase._EDrawObjectMoveEventHandler _EDrawObjectMove;
        public event IDrawAreaBase._EDrawObjectMoveEndEventHandler _EDrawObjectMoveEnd;
        public event IDrawAreaBase._EDrawObjectResizeEventHandler _EDrawObjectResize;
        public event IDrawAreaBase._EDrawObjectResizeEndEventHandler _EDrawObjectResizeEnd;
        public event IDrawAreaBase._EDrawObjectSelectionChangedEventHandler _EDrawObjectSelectionChanged;
        public event IDrawAreaBase._EDrawObjectPaintEventHandler _EDrawObjectPaint;
        public event IDrawAreaBase._ActiveToolChangedEventHandler _ActiveToolChanged;

        protected virtual void OnDrawObjectDeleted(DrawObjectDeletedEventArgs e)
        {
            if (_EDrawObjectDeleted != null) _EDrawObjectDeleted(this, e);
            // Each specific event is followed by the general edited event, so a handler on edited
            // sees every kind of change.
            OnDrawObjectEditted(e);
        }

        protected virtual void OnDrawObjectCreated(DrawObjectCreatedEventArgs e)
        {
            if (_EDrawObjectCreated != null) _EDrawObjectCreated(this, e);
            OnDrawObjectEditted(e);
        }

        protected internal virtual void OnDrawObjectMove(DrawObjectMoveEventArgs e)
        {
            if (_EDrawObjectMove != null) _EDrawObjectMove(this, e);
            OnDrawObjectEditted(e);
        }

        protected internal virtual void OnDrawObjectMoveEnd(DrawObjectMoveEndEventArgs e)
        {
            if (_EDrawObjectMoveEnd != null) _EDrawObjectMoveEnd(this, e);
            OnDrawObjectEditted(e);
        }

        protected internal virtual void OnDrawObjectResize(DrawObjectResizeEventArgs e)
        {
            if (_EDrawObjectResize != null) _EDrawObjectResize(this, e);
            OnDrawObjectEditted(e);
        }

        protected internal virtual void OnDrawObjectResizeEnd(DrawObjectResizeEndEventArgs e)
        {
            if (_EDrawObjectResizeEnd != null) _EDrawObjectResizeEnd(this, e);
            OnDrawObjectEditted(e);
        }

        protected internal virtual void OnDrawObjectSelectionChanged(DrawObjectSelectionChangedEventArgs e)
        {
            if (_EDrawObjectSelectionChanged != null) _EDrawObjectSelectionChanged(this, e);
            OnDrawObjectEditted(e);
        }

        protected virtual void OnDrawObjectEditted(DrawObjectEdittedEventArgs e)
        {
            if (_EDrawObjectEditted != null) _EDrawObjectEditted(this, e);
        }

        protected virtual void OnDrawObjectPaint(DrawObjectPaintEventArgs e)
        {
            if (_EDrawObjectPaint != null) _EDrawObjectPaint(this, e);
        }

        protected virtual void OnActiveToolChanged(System.EventArgs e)
        {
            if (_ActiveToolChanged != null) _ActiveToolChanged(this, e);
        }
        #endregion
    }
}
