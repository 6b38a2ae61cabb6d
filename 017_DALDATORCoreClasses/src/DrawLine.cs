using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Runtime.Serialization;
using System.Windows.Forms;
using DALDATOR.Core.Enums;
using DALDATOR.Core.Structures;

namespace DALDATOR.Core.Classes
{
    /// <summary>
    /// DrawLine Inherits from DrawRegion
    /// </summary>
    [Serializable]
    public class DrawLine : DrawRegion
    {
        #region Fields

        /// <summary>
        /// const string start
        /// </summary>
        private const string _ConstStartWord = @"Start";

        /// <summary>
        /// const string end
        /// </summary>
        private const string _ConstEndWord = @"End";

        /// <summary>
        /// start point
        /// </summary>
        private Point _startPoint;

        /// <summary>
        /// end point
        /// </summary>
        private Point _endPoint;

        /// <summary>
        /// Cursor of the handle
        /// </summary>
        private Cursor _vCursor;

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="DrawLine"/> class.
        /// </summary>
        public DrawLine()
        {
            // The default line runs from (0, 0) to (1, 1), so it is never zero-length.
            SetLine(0, 0, 1, 1);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="DrawLine"/> class.
        /// </summary>
        /// <param name="x1">The X1.</param>
        /// <param name="y1">The Y1.</param>
        /// <param name="x2">The X2.</param>
        /// <param name="y2">The Y2.</param>
        public DrawLine(int x1, int y1, int x2, int y2)
        {
            SetLine(x1, y1, x2, y2);
        } 
        #endregion

        #region Methods

        /// <summary>
        /// Sets the start and end point of the line.
        /// </summary>
        /// <param name="x1">The X1.</param>
        /// <param name="y1">The Y1.</param>
        /// <param name="x2">The X2.</param>
        /// <param name="y2">The Y2.</param>
        public virtual void SetLine(int x1, int y1, int x2, int y2)
        {
            _startPoint.X = x1;
            _startPoint.Y = y1;
            _endPoint.X = x2;
            _endPoint.Y = y2;
            // Both handles share this cursor.
            _vCursor = Cursors.NoMove2D;
        }

        #endregion

        #region override
        /// <summary>
        /// Draws the specified object to this Graphic.
        /// </summary>
        /// <param name="g">The graphic.</param>
        public override void Draw(Graphics g)
        {
            base.Draw(g);
            g.SmoothingMode = SmoothingMode.AntiAlias;
            g.SmoothingMode = gSmoothingMode;

            // The line is drawn solid in DashColor, then dashed in Color over the top, which gives
            // a two-colour dash.
            Pen vPen = new Pen(Color, Width);
            vPen.Color = DashColor;
            g.DrawLine(vPen, _startPoint.X, _startPoint.Y,_endPoint.X, _endPoint.Y );

            vPen.Color = Color;
            // The dash pattern is scaled by pen width: with Width 2, dashes are 4 pixels long with
            // 6-pixel gaps.
            vPen.DashPattern = new float[] { 2, 3 };
            g.DrawLine(vPen, _startPoint.X, _startPoint.Y, _endPoint.X, _endPoint.Y);
            vPen.Dispose();
        }


        /// <summary>
        /// Gets the handle location by the handle index.
        /// </summary>
        /// <param name="vHandleNr">The handle nr.</param>
        /// <returns></returns>
        public override Point GetHandleLocation(int vHandleNr)
        {
            // Handle 1 is the start point; any other number maps to the end point.
            if (vHandleNr == 1) return _startPoint;
            return _endPoint;
        }

        /// <summary>
        /// Gets the cursor of the handle.
        /// </summary>
        /// <param name="vHandleNr">The handle nr.</param>
        /// <returns>Cursor of the handle</returns>
        public override Cursor GetHandleCursor(int vHandleNr)
        {
            switch (vHandleNr)
            {
                case 1:
                    return _vCursor;
                case 2:
                    return _vCursor;
                default:
                    return Cursors.Default;
            }
        }

        /// <summary>
        /// Moves the Object by the delta X and Y.
        /// </summary>
        /// <param name="vDeltaX">The delta X.</param>
        /// <param name="vDeltaY">The delta Y.</param>
        public override void Move(int vDeltaX, int vDeltaY)
        {
            // Both points shift by the same delta, so the length and direction of the line are
            // kept.
            base.Move(vDeltaX, vDeltaY);
            // Translate the point
            _startPoint.X += vDeltaX;
            _startPoint.Y += vDeltaY;
            _endPoint.X += vDeltaX;
            _endPoint.Y += vDeltaY;
            Invalidate();
        }

        /// <summary>
        /// Moves the specified object to the new location.
        /// </summary>
        /// <param name="newLocation">The new location.</param>
        public override void Move(Point newLocation)
        {
            base.Move(newLocation);
        }

        /// <summary>
        /// Moves the handle to an absolute position in the draw area.
        /// </summary>
        /// <param name="vPoint">The point</param>
        /// <param name="vHandleNr">The handle nr.</param>
        public override void MoveHandleTo(Point vPoint, int vHandleNr)
        {
            base.MoveHandleTo(vPoint, vHandleNr);
            // As in GetHandleLocation, any handle number other than 1 moves the end point.
            if (vHandleNr == 1) _startPoint = vPoint;
            else _endPoint = vPoint;
            Invalidate();
        }

        /// <summary>
        /// Saves the object to a "Serialization Stream".
        /// </summary>
        /// <param name="vInfo">The info.</param>
        /// <param name="vOrderNr">The order nr.</param>
        public override void SaveToStream( SerializationInfo vInfo, int vOrderNr)
        {
            // Keys carry the order number, for example "Start3", so several objects can share one
            // SerializationInfo. Loading must use the same order number.
            vInfo.AddValue(string.Format(CultureInfo.InvariantCulture, @"{0}{1}", _ConstStartWord, vOrderNr), _startPoint);
            vInfo.AddValue(string.Format(CultureInfo.InvariantCulture, @"{0}{1}", _ConstEndWord,vOrderNr), _endPoint);
            base.SaveToStream(vInfo, vOrderNr);
        }

        /// <summary>
        /// Loads the object with previously stored settings from a "Serialization Stream".
        /// </summary>
        /// <param name="vInfo">The info.</param>
        /// <param name="vOrderNr">The order nr.</param>
        public override void LoadFromStream(SerializationInfo vInfo, int vOrderNr)
        {
            // GetValue throws if a key was not saved under this order number.
            _startPoint = (Point)(vInfo.GetValue(string.Format(CultureInfo.InvariantCulture, @"{0}{1}", _ConstStartWord, vOrderNr), typeof(Point)));
            _endPoint = (Point)(vInfo.GetValue(string.Format(CultureInfo.InvariantCulture, @"{0}{1}", _ConstEndWord, vOrderNr), typeof(Point)));
            base.LoadFromStream(vInfo, vOrderNr);
        }
        /// <summary>
        /// Creates the line region.
        /// </summary>
        /// <returns></returns>
        public override bool CreateRegion()
        {
            // The region is built only once. While a path exists, nothing is rebuilt and false is
            // returned.
            if (GraphicsPath != null)
            {
                return false;
            }
            // make a min width or height for the line 
            if (_startPoint.X == _endPoint.X &&( _startPoint.Y == _endPoint.Y) )
            {
                // A zero-length line is nudged by one pixel so the path has extent. This changes
                // the stored end point.
                _endPoint.X++;
                _endPoint.Y++;
            }

            GraphicsPath = new GraphicsPath();
            GraphicsPath.AddLine(_startPoint, _endPoint);
            // Widening with an 11-pixel pen gives a hit area of about 5 pixels on each side of the
            // line.
            GraphicsPath.Widen(new Pen(Color.Black, 11));
            Region = new Region(GraphicsPath);
            base.CreateRegion();
            return true;
        }

        /// <summary>
        /// Creates the pixel point array.
        /// </summary>
        /// <returns>created points</returns>
        protected override Point[] CreatePixelPntArray()
        {
            // A purely horizontal or vertical line has zero width or height here, so no pixels are
            // produced.
            Rectangle vR = Bounds;

            if(vR.IsEmpty || vR.Width <= 0 || vR.Height <=0 )
                return null;

            int vDx = _endPoint.X - _startPoint.X;
            int vDy = _endPoint.Y - _startPoint.Y;

            // vSteep is true when the line is longer in x than in y; otherwise x and y are swapped
            // so the loop always walks the longer axis. For (0, 0)-(3, 10), dx 3 < dy 10, so the
            // coordinates are swapped and the loop walks 0..10.
            bool vSteep = (Math.Abs(vDx) - Math.Abs(vDy)) > 0;
            bool vSwitch = !vSteep;

            Point vStart=new Point();
            Point vStop = new Point();

            if (vSteep)
            {
                vStart = _startPoint;
                vStop = _endPoint;
            }else if(vSwitch)
            {
                vStart = new Point(_startPoint.Y, _startPoint.X);
                vStop = new Point(_endPoint.Y, _endPoint.X);
            }

            vDx = vStop.X - vStart.X;
            vDy = vStop.Y - vStart.Y;

            bool vRight = (vDx >= 0);
            bool vLeft = (vDx < 0);

            bool vGoDown = (vDy < 0);
            bool voGoRight = (vDy >= 0);
            bool vL2R = vLeft;

            Range vXRange = new Range();
            Range vYRange = new Range();

            // Both ranges run from the left-hand point to the right-hand point. For leftward
            // lines, stop and start are taken in reverse.
            if (vRight)
            {
                if (vGoDown)
                {
                    vXRange = new Range(vStart.X,vStop.X);
                    vYRange = new Range(vStart.Y, vStop.Y);
                }else if (voGoRight)
                {
                    vXRange = new Range(vStart.X, vStop.X);
                    vYRange = new Range(vStart.Y, vStop.Y);
                }
            }
            else if (vLeft)
            {
                if (vGoDown)
                {
                    vXRange = new Range(vStop.X, vStart.X);
                    vYRange = new Range(vStop.Y, vStart.Y);
                }else if (voGoRight)
                {
                    vXRange = new Range(vStop.X, vStart.X);
                    vYRange = new Range(vStop.Y, vStart.Y);
                }
            }

            Point[] vRTPntArr = null;

            // There is one entry per step along the major axis: a range of 0..10 gives 11 points.
            Array.Resize(ref vRTPntArr, Math.Abs(vXRange.Diff()) + 1);

            LinearEq lineEq = new LinearEq();
            for (int i = vXRange.Min; i <= vXRange.Max; i++)
            {
                vRTPntArr[i - vXRange.Min].X = i;
                vRTPntArr[i - vXRange.Min].Y = (int) lineEq.GetY(i, vXRange, vYRange);
            }

            lineEq = null;

            if (vSteep)
            {
               
            }
            else if (vSwitch)
            {
                // Swapped coordinates are restored so the points are back in drawing space.
                for (int i = 0; i < vRTPntArr.Length; i++)
                {
                    int vTemp = vRTPntArr[i].X;
                    vRTPntArr[i].X = vRTPntArr[i].Y;
                    vRTPntArr[i].Y = vTemp;
                }
            }

            // Leftward lines were generated from the stop point, so reversing restores
            // start-to-end order.
            if(vL2R) Array.Reverse(vRTPntArr);

            bool vFiltered = false;
            Point[] vTmpPntArr = null;
            int n = 0;


            DeInterlace vDeInterLace = DeInterlace;

            // The first pass only counts the points that pass the filter. The array is then sized
            // to that count, and the second pass fills it.
            while (true)
            {
                for (int i = 0; i < vRTPntArr.Length; i++)
                {
                    Point point = vRTPntArr[i];

                    // UseEven keeps rows with an even Y and UseOdd keeps rows with an odd Y; any
                    // other setting keeps every point.
                    if (vDeInterLace == DeInterlace.UseEven && point.Y % 2 != 0)
                        vFiltered = true;
                    else if (vDeInterLace == DeInterlace.UseOdd && point.Y % 2 == 0)
                        vFiltered = true;
                    else vFiltered = false;

                    if (vFiltered == false)
                    {
                        if (vTmpPntArr != null) vTmpPntArr[n] = point;
                        n++;
                    }
                }

                // If no point passes the filter, the unfiltered array is returned.
                if (n == 0)
                {
                    vTmpPntArr = vRTPntArr;
                    break;
                }

                // If only one point passes the filter, the full unfiltered array is returned too.
                if (n == 1)
                {
                    vTmpPntArr = vRTPntArr;
                    break;
                }

                if (vTmpPntArr != null) break;
                Array.Resize(ref vTmpPntArr, n);
                n = 0;
            }

            return vTmpPntArr;
        }
      
        #endregion


        #region Properties

        /// <summary>
        /// Gets the bounds of the DrawLine.
        /// </summary>
        /// <value>The bounds.</value>
        public override Rectangle Bounds
        {
            // The rectangle is normalized, so its size is the same whichever end is the start.
            get { return DrawingEx.GetNormalizedRectangle(_startPoint, _endPoint); }
        }

        /// <summary>
        /// Gets the start point of the DrawLine.
        /// </summary>
        /// <value>The start point.</value>
        public virtual Point StartPoint
        {
            get { return _startPoint; }
        }

        /// <summary>
        /// Gets the end point of the DrawLine.
        /// </summary>
        /// <value>The end point.</value>
        public virtual Point EndPoint
        {
            get { return _endPoint; }
        }

        /// <summary>
        /// Gets the count of the points.
        /// </summary>
        /// <value>The count of points.</value>
        public override int HandleCount
        {
            get { return 2; }
        }

        /// <summary>
        /// Gets the DrawTooleType.
        /// </summary>
        /// <value>The type.</value>
        public override DrawToolType DrawType { get { return DrawToolType.DrawLine; } }

        /// <summary>
        /// Gets the location of the DrawLine.
        /// </summary>
        /// <value>The location.</value>
        public override Point Location{ get { return _startPoint; } }
        #endregion
    }
}
