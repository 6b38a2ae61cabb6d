using System.IO;
using System.Windows.Forms;

using DALDATOR.Properties;

namespace DALDATOR.Core.Classes
{
    /// <summary>
    /// This is the tool to draw a draw point
    /// </summary>
    public class ToolDrawPoint : ToolDrawObject
    {
        /// <summary>
        /// The constructor
        /// </summary>
        public ToolDrawPoint()
        {
            // The cursor is loaded from the raw bytes of an embedded resource.
            Cursor = new Cursor((new MemoryStream(Resources.PointCursor)));
        }

        /// <summary>
        /// This function is called when the mouse is down
        /// </summary>
        /// <param name="vDrawArea">The belonging draw area</param>
        /// <param name="e">The event argruments</param>
        public override void OnMouseDown(DrawAreaBase vDrawArea, MouseEventArgs e)
        {
            // Each mouse press adds a new point object at the press position.
            AddNewDrawObject(vDrawArea, vDrawArea.CreateDrawPoint(e.X, e.Y));
        }

        /// <summary>
        /// This methode is called when the mouse is moving
        /// </summary>
        /// <param name="vDrawArea">The draw area</param>
        /// <param name="e">The event arguments</param>
        public override void OnMouseMove(DrawAreaBase vDrawArea, MouseEventArgs e)
        {
            // Set on every move, even with no button pressed, so the tool cursor stays visible
            // over the area.
            vDrawArea.Cursor = Cursor;

            if (e.Button != MouseButtons.Left) return;
            var vPoint = new System.Drawing.Point(e.X, e.Y);
            // While the left button is held, handle 1 of the object at index 0 of the draw list
            // follows the mouse.
            vDrawArea.DrawList[0].MoveHandleTo(vPoint, 1);
            RaisDrawObjectResize(vDrawArea);
            vDrawArea.Refresh();
        }
    }
}
