/*
 * Base for tools that make a draw object in one press, drag and release. Subclasses add the object
 * on mouse-down through AddNewDrawObject and report drags through RaisDrawObjectResize. On
 * mouse-up the first object in the draw list is normalized, the area is set back to the PLAIN
 * tool, mouse capture is released and the area repaints.
 */
using System.Windows.Forms;

using DALDATOR.Core.EventArgs;
using DALDATOR.Core.INTERFACEs;
using DALDATOR.Properties;

namespace DALDATOR.Core.Classes
{
    /// <summary>
    /// This is any drawTool
    /// </summary>
    [System.Diagnostics.DebuggerNonUserCode]
    public abstract class ToolDrawObject : ToolDrawBase
    {
        #region Fields

        private Cursor _vCursor;
        private DrawObject _vDrawObject;

        #endregion

        #region Propertys

        protected Cursor Cursor
        {
            get { return _vCursor; }
            set { _vCursor = value; }
        }

        public override DrawObject DrawObject
        {
            get { return _vDrawObject; }
            set { _vDrawObject = value; }
        }

        #endregion

        #region Constructors

        protected ToolDrawObject() { }

        #endregion

        #region Methods

        protected void AddNewDrawObject(DrawAreaBase vDrawArea, DrawObject vDrawObject)
        {
            vDrawArea.AddNewDrawObject(vDrawObject);
            // Stored so the DrawObject property returns the object this tool created most
            // recently.
            _vDrawObject = vDrawObject;
        }

        public override void OnMouseUp(DrawAreaBase vDrawArea, MouseEventArgs e)
        {
            vDrawArea.DrawList[0].Normalize();
            vDrawArea.ActiveTool = Core.Enums.DrawToolType.PLAIN;
            vDrawArea.Capture = false;
            vDrawArea.Refresh();
            base.OnMouseUp(vDrawArea, e);
        }

        protected void RaisDrawObjectResize(DrawAreaBase drawArea)
        {
            // The event carries only the object at index 0 of the draw list.
            drawArea.OnDrawObjectResize(new DrawObjectResizeEventArgs(new IDrawObject[] { drawArea.DrawList[0] }));
        }
        #endregion
    }
}
