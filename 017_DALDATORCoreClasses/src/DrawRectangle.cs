/*
 * Keeps one Rectangle as the geometry of a drawable shape and derives from it the eight resize
 * handles, their cursors, the hit-test region, the intersection test and the serialized form.
 * Move, MoveHandleTo and Normalize rewrite that rectangle and then call Invalidate. MoveHandleTo
 * may leave a negative width or height; Normalize and GetNormalizedRectangle turn such a rectangle
 * back into one whose origin is its top-left corner. Drawing, moving, serialization and region
 * building also call into the base class so its own state is handled alongside.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Runtime.Serialization;
using System.Windows.Forms;

using ENUMs=DALDATOR.Core.Enums;

namespace DALDATOR.Core.Classes
{
    /// <summary>
    /// Represents a rectangle in the graphical drawing panel, which can  have both forecolor and backcolor.
    /// </summary>
    [Serializable]
    public class DrawRectangle : DrawRegion
    {
        /// <summary>
        /// Prefix of the serialization key; the order number is appended, so object 3 stores its
        /// rectangle under Rect3.
        /// </summary>
        private const string    _ConstRectangleWord = "Rect";

        /// <summary>
        /// May hold a negative width or height after a handle drag until Normalize runs.
        /// </summary>
        private Rectangle   _vRectangle;

        /// <summary>
        /// Starts as a 1 by 1 rectangle at the origin rather than an empty one.
        /// </summary>
        public DrawRectangle()
        {
            SetRectangle( 0, 0, 1, 1 );
        }
        public DrawRectangle(int vX, int vY, int vWidth, int vHeight)
        {
            SetRectangle(vX, vY, vWidth, vHeight);
        }

        protected Rectangle Rectangle
        {
            [DebuggerNonUserCode]
            get
            {
                return _vRectangle;
            }
            [DebuggerNonUserCode]
            set
            {
                _vRectangle = value;
            }
        }

        public override ENUMs.DrawToolType DrawType
        {
            get
            {
                return ENUMs.DrawToolType.Rectangle;
            }
        }

        public override Point Location
        {
            get
            {
                return _vRectangle.Location;
            }
        }

        /// <summary>
        /// Calls the base drawing first, then DrawRectangleFrame with the line width, color and
        /// dash color; a subclass can override that frame method to draw its own outline instead.
        /// </summary>
        public override void Draw(Graphics g)
        {
            base.Draw(g);
                
            DrawRectangleFrame(g, Rectangle, Width, Color, DashColor);
        }

        /// <summary>
        /// Handles are numbered clockwise from the top-left corner: 1, 3, 5 and 7 are corners, 2,
        /// 4, 6 and 8 the edge midpoints. Midpoints use integer division, so X 10 with Width 5
        /// gives a center X of 12. A number outside 1 to 8 returns the top-left corner.
        /// </summary>
        public override Point GetHandleLocation(int vHandleNr)
        {
            int vX, vY;

            int vXCenter = _vRectangle.X + _vRectangle.Width/2;
            int vYCenter = _vRectangle.Y + _vRectangle.Height/2;

            vX = _vRectangle.X;
            vY = _vRectangle.Y;

            switch (vHandleNr)
            {
                case 1:
                    vX = _vRectangle.X;
                    vY = _vRectangle.Y;
                    break;
                case 2:
                    vX = vXCenter;
                    vY = _vRectangle.Y;
                    break;
                case 3:
                    vX = _vRectangle.Right;
                    vY = _vRectangle.Y;
                    break;
                case 4:
                    vX = _vRectangle.Right;
                    vY = vYCenter;
                    break;
                case 5:
                    vX = _vRectangle.Right;
                    vY = _vRectangle.Bottom;
                    break;
                case 6:
                    vX = vXCenter;
                    vY = _vRectangle.Bottom;
                    break;
                case 7:
                    vX = _vRectangle.X;
                    vY = _vRectangle.Bottom;
                    break;
                case 8:
                    vX = _vRectangle.X;
                    vY = vYCenter;
                    break;
            }
            return new Point(vX, vY);
        }

        /// <summary>
        /// Opposite corners share a diagonal cursor (1 and 5, 3 and 7), and edge handles get the
        /// cursor for their single axis; any other number gets the default cursor.
        /// </summary>
        public override Cursor GetHandleCursor(int vHandleNr)
        {
            switch (vHandleNr)
            {
                case 1:
                    return Cursors.SizeNWSE;
                case 2:
                    return Cursors.SizeNS;
                case 3:
                    return Cursors.SizeNESW;
                case 4:
                    return Cursors.SizeWE;
                case 5:
                    return Cursors.SizeNWSE;
                case 6:
                    return Cursors.SizeNS;
                case 7:
                    return Cursors.SizeNESW;
                case 8:
                    return Cursors.SizeWE;
                default:
                    return Cursors.Default;
            }
        }

        /// <summary>
        /// Shifts the origin by the deltas and keeps the size, after the base class has moved its
        /// own state.
        /// </summary>
        public override void Move(int vDeltaX, int vDeltaY)
        {
            base.Move(vDeltaX, vDeltaY);
            SetRectangle( _vRectangle.X + vDeltaX, _vRectangle.Y + vDeltaY, _vRectangle.Width, _vRectangle.Height  );
            Invalidate();
        }
        public override void Move(Point newLocation)
        {
            base.Move(newLocation);
            SetRectangle( newLocation.X, newLocation.Y, _vRectangle.Width, _vRectangle.Height );
            Invalidate();
        }

        /// <summary>
        /// Each handle replaces only the edges it sits on and keeps the others fixed, so dragging
        /// handle 4 of (10, 10, 20, 20) to x 40 gives width 30.
        /// </summary>
        public override void MoveHandleTo(Point vPoint, int vHandleNr)
        {
            base.MoveHandleTo(vPoint, vHandleNr);

            int vLeft   = Rectangle.Left;
            int vTop    = Rectangle.Top;
            int vRight  = Rectangle.Right;
            int vBottom = Rectangle.Bottom;

            switch (vHandleNr)
            {
                case 1:
                    vLeft   = vPoint.X;
                    vTop    = vPoint.Y;
                    break;
                case 2:
                    vTop    = vPoint.Y;
                    break;
                case 3:
                    vRight  = vPoint.X;
                    vTop    = vPoint.Y;
                    break;
                case 4:
                    vRight  = vPoint.X;
                    break;
                case 5:
                    vRight  = vPoint.X;
                    vBottom = vPoint.Y;
                    break;
                case 6:
                    vBottom = vPoint.Y;
                    break;
                case 7:
                    vLeft   = vPoint.X;
                    vBottom = vPoint.Y;
                    break;
                case 8:
                    vLeft   = vPoint.X;
                    break;
            }
            // Width and height are recomputed from the edges and can go negative: handle 4 of the
            // same rectangle dragged to x 5 gives width -5, which stays until Normalize runs.
            SetRectangle(vLeft, vTop, vRight-vLeft, vBottom-vTop);
            Invalidate();
        }

        public override void Dump()
        {
            base.Dump();

            Trace.WriteLine("rectangle.X = "       + _vRectangle.X.ToString(CultureInfo.InvariantCulture));
            Trace.WriteLine("rectangle.Y = "       + _vRectangle.Y.ToString(CultureInfo.InvariantCulture));
            Trace.WriteLine("rectangle.Width = "   + _vRectangle.Width.ToString(CultureInfo.InvariantCulture));
            Trace.WriteLine("rectangle.Height = "  + _vRectangle.Height.ToString(CultureInfo.InvariantCulture));
        }

        /// <summary>
        /// Rewrites the stored rectangle itself, so handle numbers and Location refer to the new
        /// top-left corner afterwards.
        /// </summary>
        public override void Normalize()
        {
            _vRectangle = GetNormalizedRectangle(_vRectangle);
            Invalidate();
        }

        /// <summary>
        /// The order number keeps keys apart when several objects write into one SerializationInfo;
        /// LoadFromStream must be given the same number to build the same key.
        /// </summary>
        public override void SaveToStream(SerializationInfo vInfo, int vOrderNr)
        {
            string  vRectangle= string.Format(CultureInfo.InvariantCulture, "{0}{1}", _ConstRectangleWord, vOrderNr);

            vInfo.AddValue(vRectangle,  _vRectangle);

            base.SaveToStream(vInfo, vOrderNr);
        }

        /// <summary>
        /// GetValue throws when no entry with this key exists, so the order number must match the
        /// one used when saving.
        /// </summary>
        public override void LoadFromStream(SerializationInfo vInfo, int vOrderNr)
        {
            string  vRectangle = string.Format(CultureInfo.InvariantCulture, "{0}{1}", _ConstRectangleWord, vOrderNr);

            _vRectangle = (Rectangle)vInfo.GetValue(vRectangle, typeof(Rectangle));

            base.LoadFromStream(vInfo, vOrderNr);
        }

        /// <summary>
        /// Builds the path only while GraphicsPath is null and returns false otherwise, so an
        /// existing region is kept until something clears the path. The stored rectangle is used as
        /// it stands, without normalizing.
        /// </summary>
        public override bool CreateRegion()
        {
            if (GraphicsPath != null)
                return false;

            GraphicsPath = new GraphicsPath();
            GraphicsPath.AddRectangle(_vRectangle);
            Region = new System.Drawing.Region(GraphicsPath);
            base.CreateRegion();

            return true;
        }


        /// <summary>
        /// Tests the stored rectangle first and falls back to the base class test, returning true
        /// if either reports an overlap.
        /// </summary>
        public override bool IntersectsWith(Rectangle vRectangle)
        {
            if (Rectangle.IntersectsWith(vRectangle))
                return true;

            if (base.IntersectsWith(vRectangle))
                return true;

            return false;
        }

        #region Helper methods

        /// <summary>
        /// Defines the outer size of the rectangle.
        /// </summary>
        public void SetRectangle(int vX, int vY, int vWidth, int vHeight)
        {
            // Assigns the fields without checking signs, so negative sizes go straight into the
            // stored rectangle.
            _vRectangle.X = vX;
            _vRectangle.Y = vY;
            _vRectangle.Width = vWidth;
            _vRectangle.Height = vHeight;
        }

        /// <summary>
        /// Helper to normalize a rectangle that is defined using two corner points.
        /// </summary>
        public static Rectangle GetNormalizedRectangle(Point vPoint1, Point vPoint2)
        {
            return GetNormalizedRectangle(vPoint1.X, vPoint1.Y, vPoint2.X, vPoint2.Y);
        }

        /// <summary>
        /// Treats X plus Width and Y plus Height as the second corner, so a rectangle with negative
        /// size comes back flipped into a positive one.
        /// </summary>
        public static Rectangle GetNormalizedRectangle(Rectangle vRectangle)
        {
            return GetNormalizedRectangle(vRectangle.X, 
                                            vRectangle.Y, 
                                            vRectangle.X + vRectangle.Width, 
                                            vRectangle.Y + vRectangle.Height);
        }

        /// <summary>
        /// Swaps each coordinate pair on its own so the smaller value becomes the origin; corners
        /// (10, 10) and (5, 18) give (5, 10, 5, 8).
        /// </summary>
        public static Rectangle GetNormalizedRectangle(int vX1, int vY1, int vX2, int vY2)
        {
            int vHelp;

            if (vX2 < vX1)
            {
                vHelp = vX2;
                vX2 = vX1;
                vX1 = vHelp;
            }

            if (vY2 < vY1)
            {
                vHelp = vY2;
                vY2 = vY1;
                vY1 = vHelp;
            }

            return new Rectangle(vX1, vY1, vX2 - vX1, vY2 - vY1);
        }

        /// <summary>
        /// Returns the number of grapple points for this object.
        /// </summary>
        public override int HandleCount
        {
            // Must agree with the eight cases handled by GetHandleLocation, GetHandleCursor and
            // MoveHandleTo.
            [DebuggerNonUserCode]
            get
            {
                return 8;
            }
        }

        #endregion
    }
}
