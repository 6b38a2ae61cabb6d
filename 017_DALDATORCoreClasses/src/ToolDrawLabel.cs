/*
 * Places a label where the left button is pressed. While the button stays down, each move drags
 * handle 1 of the draw list's first object to the pointer, raises a resize event and repaints.
 * ToolDrawObject handles mouse-up.
 */
using System.IO;
using System.Windows.Forms;

using DALDATOR.Properties;

namespace DALDATOR.Core.Classes
{
    /// <summary>
    /// This is any drawTool
    /// </summary>
    public class ToolDrawLabel : ToolDrawObject
    {
        #region Constructors

        public ToolDrawLabel()
        {
            Cursor = new Cursor(new MemoryStream(Resources.PointCursor));
        }


        #endregion

        #region Methods

        public override void OnMouseDown(DrawAreaBase vDrawArea, MouseEventArgs e)
        {
            AddNewDrawObject(vDrawArea, vDrawArea.CreateDrawLabel(e.X, e.Y));
        }

        public override void OnMouseMove(DrawAreaBase vDrawArea, MouseEventArgs e)
        {
            // The tool's cursor is reapplied on every move, whether or not a button is held.
            vDrawArea.Cursor = Cursor;
            if (e.Button == MouseButtons.Left)
            {
                System.Drawing.Point vPoint = new System.Drawing.Point(e.X, e.Y);

                vDrawArea.DrawList[0].MoveHandleTo(vPoint, 1);
                RaisDrawObjectResize(vDrawArea);
                vDrawArea.Refresh();
            }
        }

        #endregion
    }
}
