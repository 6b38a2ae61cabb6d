using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using ENUMs=DALDATOR.Core.Enums;

namespace DALDATOR.Core.Classes
{
    /// <summary>
    /// This is a regualar ellipse that has a certain forecolor, backcolor, and rectangle which defines the bounding rectangle of the ellipse,
    /// where the ellipse lines touches the bounding rectangle just at its center points.
    /// </summary>
    [Serializable]
    public class DrawEllipse : DrawRectangle
    {
        public DrawEllipse()
        {
        }

        public DrawEllipse( int x, int y, int width, int height )
        {
            // The parameterless base constructor has already set the 1x1 rectangle; it is replaced
            // here.
            SetEllipse( x, y, width, height );
        }

        public void SetEllipse(int x, int y, int width, int height)
        {
            Rectangle = new Rectangle(x, y, width, height);
        }

        public override void Draw(Graphics g)
        {
            base.Draw(g);

            g.SmoothingMode = gSmoothingMode;

            //Draw the ellipse's normal color border with a 'dash' pattern of the backcolor, to signify selection.
            Pen vPen = new Pen(Color, Width);
            vPen.DashPattern = new float[]{3, 3};
            vPen.Color = DashColor;
            vPen.DashStyle = DashStyle.Solid;
            // Uses the normalized rectangle, so the ellipse still draws while a handle drag leaves
            // a negative width or height. The second pass below draws over this one.
            g.DrawEllipse(vPen, GetNormalizedRectangle(Rectangle));

            //Draw an inverse color dashed border so that the ellipse can be distinquished from its background.
            vPen.Color = Color;
            vPen.DashStyle = DashStyle.Dash;
            vPen.DashPattern = new float[] { 3, 3 };
            g.DrawEllipse(vPen, GetNormalizedRectangle(Rectangle));

            vPen.Dispose();
        }

        /// <summary>
        /// Left empty so that base.Draw draws no rectangular frame around the ellipse.
        /// </summary>
        protected override void DrawRectangleFrame(Graphics g, Rectangle rect, int rectThick, Color rectForeColor, Color rectBackColor)
        {
        }

        public override void Move(int vDeltaX, int vDeltaY)
        {
            base.Move(vDeltaX,vDeltaY);
            Invalidate();
        }

        public override void Move(Point newLocation)
        {
            base.Move(newLocation);
            Invalidate();
        }

        public override void MoveHandleTo(Point vPoint, int vHandleNr) 
        {
            base.MoveHandleTo( vPoint, vHandleNr );
            Invalidate();
        }

        public override bool CreateRegion()
        {
            if (GraphicsPath != null)
                return false;

            GraphicsPath = new GraphicsPath();
            // An ellipse path makes the region and hit testing follow the curved outline rather
            // than the bounding box.
            GraphicsPath.AddEllipse(Rectangle);
            Region = new System.Drawing.Region(GraphicsPath);
            base.CreateRegion();

            return true;
        }
    
        #region Properties
        /// <summary>
        /// Indicates that this object is an ellipse draw object.
        /// </summary>
        public override ENUMs.DrawToolType DrawType
        {
		    get { return ENUMs.DrawToolType.Ellipse; }
	    }

        public override Point Location { get { return base.Location; } }

        #endregion


    }
}
