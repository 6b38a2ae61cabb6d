/*
 * Creates a line on mouse-down. While the left button is held, each move drags handle 2 of the
 * draw list's first object to the pointer and raises a resize event.
 */
using System.IO;
using System.Windows.Forms;

using DALDATOR.Properties;

namespace DALDATOR.Core.Classes
{
    public class ToolDrawLine : ToolDrawObject
    {
        #region Constructors

        public ToolDrawLine()
        {
            Cursor = new Cursor(new MemoryStream(Resources.LineCursor));
        }

        #endregion

        #region Methods

        public override void OnMouseDown(DrawAreaBase vDrawArea, MouseEventArgs e)
        {
            // The end point is one pixel off the start: a press at (10, 20) gives a line from (10,
            // 20) to (11, 21).
            AddNewDrawObject(vDrawArea, vDrawArea.CreateDrawLine(e.X, e.Y, e.X + 1, e.Y + 1));
        }

        public override void OnMouseMove(DrawAreaBase vDrawArea, MouseEventArgs e)
        {
            vDrawArea.Cursor = Cursor;
            if (e.Button == MouseButtons.Left)
            {
                System.Drawing.Point vPoint = new System.Drawing.Point(e.X, e.Y);

                vDrawArea.DrawList[0].MoveHandleTo(vPoint, 2);
                RaisDrawObjectResize(vDrawArea);
                vDrawArea.Refresh();
            }
        }

        #endregion
    }
}
