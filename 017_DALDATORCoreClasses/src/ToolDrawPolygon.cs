using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Windows.Forms;
using DALDATOR.Core;
using DALDATOR.Core.Classes;
using DALDATOR.Core.Enums;
using DALDATOR.Core.INTERFACEs;
using DALDATOR.Core.Structures;
using DALDATOR.Properties;

namespace DALDATOR.Core.Classes
{
    /// <summary>
    /// Tool that draws a polygon by dragging the mouse
    /// </summary>
    public class ToolDrawPolygon : ToolDrawObject
    {
        /// <summary>
        /// Min distance
        /// </summary>
        private const int _ConstMinDistance = 15 * 15;

        /// <summary>
        /// Last point x
        /// </summary>
        private int _vLastX;

        /// <summary>
        /// Last point y
        /// </summary>
        private int _vLastY;

        /// <summary>
        /// The new polygon
        /// </summary>
        private DrawPolygon _vNewPolygon;

        /// <summary>
        /// Initializes a new instance of the <see cref="ToolDrawPolygon"/> class.
        /// </summary>
        public ToolDrawPolygon()
        {
            // The cursor is built from image bytes held in the resources rather than from a stock
            // cursor.
            Cursor = new Cursor(new MemoryStream(Resources.PencilCursor));
        }
        #region override

        /// <summary>
        /// Raises the mouse down event.
        /// </summary>
        /// <param name="vDrawArea">The DrawArea.</param>
        /// <param name="e">The e.</param>
        public override void OnMouseDown(DrawAreaBase vDrawArea, MouseEventArgs e)
        {
            // The polygon starts with both ends at the press point, so a press alone already
            // yields a drawable object.
            _vNewPolygon = vDrawArea.CreateDrawPolygon(e.X,e.Y,e.X,e.Y);
            AddNewDrawObject(vDrawArea, _vNewPolygon);
            _vLastX = e.X;
            _vLastY = e.Y;
        }

        /// <summary>
        /// Raises the mouse move event.
        /// </summary>
        /// <param name="vDrawArea">The DrawArea.</param>
        /// <param name="e">The e.</param>
        public override void OnMouseMove(DrawAreaBase vDrawArea, MouseEventArgs e)
        {
            vDrawArea.Cursor = Cursor;
            if (e.Button != MouseButtons.Left) return;
            if (_vNewPolygon == null) return;

            Point vNewPoint = new Point(e.X, e.Y);
            // The squared distance is compared against the squared threshold, which avoids a
            // square root. A move of (9, 12) gives 81 + 144 = 225, which reaches 15 * 15 and adds
            // a point.
            int vDistance = (e.X - _vLastX) * (e.X - _vLastX) + (e.Y - _vLastY) * (e.Y - _vLastY);
            if (vDistance < _ConstMinDistance)
            {
                // A short move drags the last handle to the pointer instead of adding a point. The
                // outline follows the mouse without collecting a point for every small step.
                _vNewPolygon.MoveHandleTo(vNewPoint, _vNewPolygon.HandleCount);
            }
            else
            {
                _vNewPolygon.AddPoint(vNewPoint);
                // The anchor moves only when a point is committed, so distance is always measured
                // from the last added point and not from the previous mouse event.
                _vLastX = e.X;
                _vLastY = e.Y;
            }
            RaisDrawObjectResize(vDrawArea);
            vDrawArea.Refresh();
        }

        /// <summary>
        /// Raises the mouse up event.
        /// </summary>
        /// <param name="vDrawArea">The DrawArea.</param>
        /// <param name="e">The e.</param>
        public override void OnMouseUp(DrawAreaBase vDrawArea, MouseEventArgs e)
        {
            // This assumes OnMouseDown ran first, because _vNewPolygon is only assigned there.
            if(_vNewPolygon._vPointArray != null)
            {
                // Two points means the mouse was released before any point beyond the first was
                // added. The shape is widened into a triangle so it keeps an area.
                if(_vNewPolygon._vPointArray.Count == 2)
                {
                    const int vMinDist = 10;
                    Point vFromPoint = (Point)_vNewPolygon._vPointArray[0];
                    Point vToPoint = (Point)_vNewPolygon._vPointArray[1];

                    // With vMinDist 10 and an end point of (100, 100), the drop point is (110,
                    // 110) and the closing point is (90, 110).
                    Point vDropPoint =new Point(vToPoint.X+vMinDist,vToPoint.Y+vMinDist);
                    Point vCloseCropPoint = new Point(vToPoint.X - vMinDist,vToPoint.Y + vMinDist);

                    _vNewPolygon._vPointArray[1] = vDropPoint;
                    _vNewPolygon.MoveHandleTo(vDropPoint,2);

                    _vNewPolygon.AddPoint(vCloseCropPoint);
                    _vNewPolygon.MoveHandleTo(vCloseCropPoint, 3);

                    _vLastX = vCloseCropPoint.X;
                    _vLastY = vCloseCropPoint.Y;
                }
            }
           

            // Clearing the polygon makes later moves without a press return early at the null
            // check in OnMouseMove.
            _vNewPolygon = null;
            base.OnMouseUp(vDrawArea, e);
        }
        #endregion
    }
}
