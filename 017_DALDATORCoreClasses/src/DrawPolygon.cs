using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Runtime.Serialization;
using DALDATOR.Core.Enums;

namespace DALDATOR.Core.Classes
{
    /// <summary>
    /// A closed polygon through the points collected by the polygon tool; each point is a handle.
    /// </summary>
    [Serializable]
    public class DrawPolygon : DrawRegion
    {
        private const string _ConstCountWord = @"PointCount";
        private const string _ConstPointWord = @"Point";

        /// <summary>
        /// The corner points (Point), in drawing order; handle n is entry n - 1. Filled by the
        /// initializer already, because the DrawObject constructor reads Location (handle 1)
        /// before this class's constructor body runs.
        /// </summary>
        internal ArrayList _vPointArray = new ArrayList { new Point(0, 0), new Point(1, 1) };

        public DrawPolygon()
        {
            SetPolygon(0, 0, 1, 1);
        }

        /// <summary>
        /// Starts the polygon with the two points (x1, y1) and (x2, y2).
        /// </summary>
        public virtual void SetPolygon(int x1, int y1, int x2, int y2)
        {
            _vPointArray = new ArrayList { new Point(x1, y1), new Point(x2, y2) };
            Invalidate();
        }

        public virtual void AddPoint(Point point)
        {
            _vPointArray.Add(point);
            Invalidate();
        }

        private Point[] Points
        {
            get { return (Point[])_vPointArray.ToArray(typeof(Point)); }
        }

        public override void Draw(Graphics g)
        {
            base.Draw(g);
            g.SmoothingMode = gSmoothingMode;
            // Solid in DashColor, then dashed in Color on top, as the line does.
            using (Pen vPen = new Pen(DashColor, Width))
            {
                g.DrawPolygon(vPen, Points);
                vPen.Color = Color;
                vPen.DashPattern = new float[] { 2, 3 };
                g.DrawPolygon(vPen, Points);
            }
        }

        public override Point GetHandleLocation(int vHandleNr)
        {
            if (vHandleNr < 1 || vHandleNr > _vPointArray.Count) vHandleNr = 1;
            return (Point)_vPointArray[vHandleNr - 1];
        }

        public override void MoveHandleTo(Point vPoint, int vHandleNr)
        {
            base.MoveHandleTo(vPoint, vHandleNr);
            if (vHandleNr < 1 || vHandleNr > _vPointArray.Count) return;
            _vPointArray[vHandleNr - 1] = vPoint;
            Invalidate();
        }

        public override void Move(int vDeltaX, int vDeltaY)
        {
            base.Move(vDeltaX, vDeltaY);
            for (int i = 0; i < _vPointArray.Count; i++)
            {
                Point p = (Point)_vPointArray[i];
                _vPointArray[i] = new Point(p.X + vDeltaX, p.Y + vDeltaY);
            }
            Invalidate();
        }

        public override bool CreateRegion()
        {
            if (GraphicsPath != null) return false;
            GraphicsPath = new GraphicsPath();
            // Lines closed into a figure: as a polygon from 3 points, and valid for the 2 points
            // the polygon tool starts with on a press (GDI+ takes a polygon only from 3).
            GraphicsPath.AddLines(Points);
            GraphicsPath.CloseFigure();
            Region = new Region(GraphicsPath);
            base.CreateRegion();
            return true;
        }

        public override void SaveToStream(SerializationInfo vInfo, int vOrderNr)
        {
            vInfo.AddValue(string.Format(CultureInfo.InvariantCulture, @"{0}{1}", _ConstCountWord, vOrderNr), _vPointArray.Count);
            for (int i = 0; i < _vPointArray.Count; i++)
                vInfo.AddValue(string.Format(CultureInfo.InvariantCulture, @"{0}{1}-{2}", _ConstPointWord, vOrderNr, i), (Point)_vPointArray[i]);
            base.SaveToStream(vInfo, vOrderNr);
        }

        public override void LoadFromStream(SerializationInfo vInfo, int vOrderNr)
        {
            int vCount = vInfo.GetInt32(string.Format(CultureInfo.InvariantCulture, @"{0}{1}", _ConstCountWord, vOrderNr));
            _vPointArray = new ArrayList();
            for (int i = 0; i < vCount; i++)
                _vPointArray.Add((Point)vInfo.GetValue(string.Format(CultureInfo.InvariantCulture, @"{0}{1}-{2}", _ConstPointWord, vOrderNr, i), typeof(Point)));
            base.LoadFromStream(vInfo, vOrderNr);
            Invalidate();
        }

        public override Rectangle Bounds
        {
            get
            {
                Point[] vPoints = Points;
                int x1 = int.MaxValue, y1 = int.MaxValue, x2 = int.MinValue, y2 = int.MinValue;
                foreach (Point p in vPoints)
                {
                    x1 = Math.Min(x1, p.X); y1 = Math.Min(y1, p.Y);
                    x2 = Math.Max(x2, p.X); y2 = Math.Max(y2, p.Y);
                }
                return Rectangle.FromLTRB(x1, y1, x2, y2);
            }
        }

        public override int HandleCount
        {
            get { return _vPointArray.Count; }
        }

        public override DrawToolType DrawType
        {
            get { return DrawToolType.Polygon; }
        }
    }
}
