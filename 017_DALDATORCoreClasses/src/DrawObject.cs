/*
 * Base shape for a drawing surface. It holds colour, dash colour, line width, de-interlace mode, a
 * text label with its bounds, selection state and pixel arrays, and gives virtual defaults that
 * subclasses override for moving, handles and hit testing. Draw renders only the label: it places
 * the label rectangle above Location, keeps it inside DrawAreaBounds, then paints a translucent
 * background and the text. HitTest and DrawHandles both walk handles 1 to HandleCount through
 * GetHandleLocation and GetHandleRectangle, so a subclass only has to supply handle positions and
 * a count. SaveToStream and LoadFromStream store four values under keys suffixed with an order
 * number, so several objects can share one SerializationInfo.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text;
using System.Windows.Forms.VisualStyles;
using System.ComponentModel;
using System.Runtime.Serialization;
using System.Windows.Forms;
using System.Diagnostics;
using DALDATOR.Core.Enums;
using DALDATOR.Core.INTERFACEs;
using System.Globalization;

namespace DALDATOR.Core.Classes
{
    [Serializable]
    public class DrawObject : IDrawObject, IDisposableEx, IReadOnly
    {

        #region RO
        /// <summary>
        /// Read-only flag. It is only stored here and reported through ReadOnly.
        /// </summary>
        bool _ReadOnly = false;
        public virtual void SetReadOnly(bool value)
        {
            this._ReadOnly = value;
        }
        public virtual bool ReadOnly
        {
            get
            {
                return this._ReadOnly;
            }
        }
        #endregion

        #region EventDisposed
        /// <summary>
        /// Raised from Dispose(true) the first time the object is disposed, with the object as
        /// sender and empty event args.
        /// </summary>
        public event System.EventHandler _EDisposed = null;
        #endregion


        #region Constructor/Destructor

        /// <summary>
        /// The order matters. The dash colour is computed from the default colour before _vColor is
        /// replaced. Font is set before SetDefaultText because the Text setter measures the new
        /// text with this Font.
        /// </summary>
        public DrawObject()
        {
            _vColor = DrawObject.DefaultColor;
            // The dash colour is the RGB inverse of the default colour, so dashed frames drawn
            // over it stay visible.
            _DashColor = GetInvColor(_vColor);
            _vColor = DrawObject.LastUsedColor;
            //Don't use Last Used Interlace
            _vDeInterlace = DefaultDeInterlace;
            _vWidth = DrawObject.LastUsedWidth;
            _vPixelPntArray = null;
            _vPixelIndArray = null;
            // Each instance gets its own 9-point Arial font. The same instance is used to measure
            // and to draw the label.
            Font = new System.Drawing.Font("Arial", 9f, FontStyle.Regular);
            // Runs while _vNumber still holds its field default. For a plain DrawObject the text
            // becomes "Object0", not "Object-1".
            SetDefaultText();
            // -1 is assigned only after the default text has been built.
            _vNumber = -1;
            gSmoothingMode = SmoothingMode.HighSpeed;
        }
        #endregion

        #region functions
        /// <summary>
        /// Inverts each RGB channel and keeps alpha. Example: ARGB (255, 200, 100, 0) becomes (255,
        /// 55, 155, 255).
        /// </summary>
        protected Color GetInvColor(Color targetColor)
        {
            return Color.FromArgb(targetColor.A, 255 - targetColor.R, 255 - targetColor.G, 255 - targetColor.B);
        }

        /// <summary>
        /// The move and handle methods in this region do nothing in the base class; shapes with
        /// geometry override them.
        /// </summary>
        public virtual void Move(int vDeltaX, int vDeltaY)
        {
        }

        public virtual void Move(System.Drawing.Point newLocation)
        {
        }

        public virtual void MoveHandleTo(System.Drawing.Point vPoint, int vHandleNr)
        {
        }

        public virtual void Normalize()
        {
        }
        #endregion

        #region Drawing functions

        /// <summary>
        /// Applies the object's smoothing mode, refreshes the label bounds clamped to the draw
        /// area, then draws the label. The label background is the object colour at alpha 150.
        /// </summary>
        public virtual void Draw(Graphics g)
        {
            g.SmoothingMode = this.gSmoothingMode;
            this.SetStateTextBounds(true);
            this.DrawText(g, this.Text, this.TextBounds, this.Font, this.Color, Color.FromArgb(150, this.Color));
        }

        /// <summary>
        /// Draws the frame twice with one pen. First a solid line in the dash colour, then a
        /// 3-on/3-off dash in the main colour over it, so the frame alternates between the two
        /// colours. Both passes use the rectangle returned by DrawRectangle.GetNormalizedRectangle.
        /// </summary>
        protected virtual void DrawRectangleFrame(Graphics g, System.Drawing.Rectangle rect, int rectThick, Color rectColor, Color rectDashColor)
        {
            g.SmoothingMode = this.gSmoothingMode;

            using (Pen p = new Pen(rectColor, rectThick))
            {
                // Inverted line below rectangle
                p.Color = rectDashColor;
                p.DashStyle = DashStyle.Solid;
                g.DrawRectangle(p, DrawRectangle.GetNormalizedRectangle(rect));

                p.Color = rectColor;
                // Line shown backwards for dashes.
                p.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash;
                p.DashPattern = new float[] { 3f, 3f };
                g.DrawRectangle(p, DrawRectangle.GetNormalizedRectangle(rect));
            }
        }
        /// <summary>
        /// The background rectangle is filled before the string is drawn at the rectangle's
        /// top-left corner, so the text stays on top.
        /// </summary>
        protected virtual void DrawText(Graphics g, string text, Rectangle textBounds, Font textFont, Color textForeColor, Color textBackColor)
        {
            using (SolidBrush sb = new SolidBrush(textBackColor))
            {
                g.FillRectangle(sb, textBounds);
            }
            using (SolidBrush sb = new SolidBrush(textForeColor))
            {
                g.DrawString(text, textFont, sb, textBounds.X, textBounds.Y);
            }
        }

        /// <summary>
        /// Records the bitmap as a draw area anchored at (0,0) and stores the row-order flag. The
        /// base class fills no arrays and returns false.
        /// </summary>
        public virtual bool CreatePixelArrays(Size vBitmapSize, bool vBottomTop)
        {
            DrawAreaBounds = new Rectangle(0, 0, vBitmapSize.Width, vBitmapSize.Height);
            this._vBottomTop = vBottomTop;
            return false;
        }


        #endregion

        #region Helper Functions

        /// <summary>
        /// In the base class, hit testing and intersection use only the label rectangle, because
        /// there is no other geometry.
        /// </summary>
        public virtual bool PointInObject(Point vPoint)
        {
            return this.TextBounds.Contains(vPoint);
        }
        public virtual bool PointInObject(int x, int y)
        {
            return this.TextBounds.Contains(new Point(x, y));
        }
        public virtual bool IntersectsWith(System.Drawing.Rectangle vRectangle)
        {
            return this.TextBounds.IntersectsWith(vRectangle);
        }


        public virtual Point GetHandleLocation(int vHandleNr)
        {
            return new Point(0, 0);
        }


        public virtual System.Windows.Forms.Cursor GetHandleCursor(int vHandleNr)
        {
            return Cursors.Default;
        }

        /// <summary>
        /// Draws only when Selected. Each handle gets a semi-transparent fill (alpha 100, dash
        /// colour RGB) and then a 1-pixel outline in the object colour. The pen's colour is
        /// switched before each step, and the fill uses the pen's brush.
        /// </summary>
        public virtual void DrawHandles(Graphics g)
        {
            if (!this.Selected) return;
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighSpeed;
            Color vHandleColor = this.Color;
            Color vHandleFillColor = System.Drawing.Color.FromArgb(100, this.DashColor.R, this.DashColor.G, this.DashColor.B);
            SolidBrush vBrush = new SolidBrush(vHandleFillColor);
            Pen vPen = new Pen(vHandleColor, 1);
            for (int vHandleNr = 1; vHandleNr <= this.HandleCount; vHandleNr++)
            {
                vPen.Color = vHandleFillColor;
                g.FillRectangle(vPen.Brush, this.GetHandleRectangle(vHandleNr));

                vPen.Color = vHandleColor;
                g.DrawRectangle(vPen, this.GetHandleRectangle(vHandleNr));
            }

            vPen.Dispose();
            vBrush.Dispose();
        }

        /// <summary>
        /// Returns a handle number from 1 to HandleCount when a selected object's handle contains
        /// the point. It returns 0 for a hit on the object itself and -1 for a miss. Handles are
        /// tested first, so a handle that overlaps the body wins.
        /// </summary>
        public virtual int HitTest(Point vPoint)
        {
            if (this.Selected)
                for (int vHandleNr = 1; vHandleNr <= this.HandleCount; vHandleNr++)
                    if (this.GetHandleRectangle(vHandleNr).Contains(vPoint))
                        return vHandleNr;

            if (this.PointInObject(vPoint)) return 0;

            return -1;
        }


        /// <summary>
        /// Handles are 6×6 squares with their top-left corner 3 pixels up and left of the handle
        /// location. Example: a handle at (50, 40) gives the rectangle (47, 37, 6, 6).
        /// </summary>
        public virtual System.Drawing.Rectangle GetHandleRectangle(int vHandleNr)
        {
            System.Drawing.Point vPoint = this.GetHandleLocation(vHandleNr);
            int vSize = 0, vOffset = 0;
            vSize = 11; vOffset = 5;
            vSize = 6; vOffset = 3;
            return new System.Drawing.Rectangle(vPoint.X - vOffset, vPoint.Y - vOffset, vSize, vSize);
        }

        const string _ConstColorWord = "Color";
        const string _ConstWidthWord = "Width";
        const string _ConstTextWord = "Text";
        const string _ConstDeInterlaceWord = "DeInterlace";
        const string _ConstEnabledWord = "Enabled";
        /// <summary>
        /// Keys are the word followed by the order number in invariant culture, for example
        /// "Width3" for order number 3. They must match the keys written by SaveToStream. Colour is
        /// rebuilt from the stored 32-bit ARGB value.
        /// </summary>
        public virtual void LoadFromStream(SerializationInfo vInfo, int vOrderNr)
        {


            //Extract information from the serialization container
            Color = System.Drawing.Color.FromArgb(vInfo.GetInt32(string.Format(CultureInfo.InvariantCulture, "{0}{1}", _ConstColorWord, vOrderNr)));
            Width = vInfo.GetInt32(string.Format(CultureInfo.InvariantCulture, "{0}{1}", _ConstWidthWord, vOrderNr));
            Text = vInfo.GetString(string.Format(CultureInfo.InvariantCulture, "{0}{1}", _ConstTextWord, vOrderNr));
            DeInterlace = (DeInterlace)vInfo.GetInt32(string.Format(CultureInfo.InvariantCulture, "{0}{1}", _ConstDeInterlaceWord, vOrderNr));
        }

        /// <summary>
        /// Writes colour as ToArgb, width, text, and DeInterlace as its int value. Each key is
        /// suffixed with vOrderNr so objects saved into the same container do not collide.
        /// </summary>
        public virtual void SaveToStream(SerializationInfo vInfo, int vOrderNr)
        {
            string serializationField = null;
            serializationField = string.Format(CultureInfo.InvariantCulture, "{0}{1}", _ConstColorWord, vOrderNr);
            vInfo.AddValue(serializationField, Color.ToArgb());
            serializationField = string.Format(CultureInfo.InvariantCulture, "{0}{1}", _ConstWidthWord, vOrderNr);
            vInfo.AddValue(serializationField, this.Width);
            serializationField = string.Format(CultureInfo.InvariantCulture, "{0}{1}", _ConstTextWord, vOrderNr);
            vInfo.AddValue(serializationField, this.Text);
            serializationField = string.Format(CultureInfo.InvariantCulture, "{0}{1}", _ConstDeInterlaceWord, vOrderNr);
            vInfo.AddValue(serializationField, (int)this.DeInterlace);
        }

        /// <summary>
        /// Writes a blank line, the runtime type name and the selection state to trace listeners.
        /// </summary>
        public virtual void Dump()
        {
            Trace.WriteLine("");
            Trace.WriteLine(this.GetType().Name);
            Trace.WriteLine("Selected = " + this._vSelected.ToString(CultureInfo.InvariantCulture));
        }


        /// <summary>
        /// Strips "Draw" from the runtime type name and appends Number. A type named DrawLine with
        /// Number 4 gets "Line4".
        /// </summary>
        public virtual void SetDefaultText()
        {
            this.Text = GetType().Name.Replace("Draw", string.Empty) + Number;
        }
        #endregion

        #region Virtual Properties



        private bool _vSelected;
        public virtual bool Selected
        {
            [DebuggerNonUserCode()]
            get
            {
                return _vSelected;
            }
            set
            {
                _vSelected = value;
            }
        }

        private Color _vColor;
        public virtual Color Color
        {
            [DebuggerNonUserCode()]
            get
            {
                return _vColor;
            }
            [DebuggerNonUserCode()]
            set
            {
                _vColor = value;
            }
        }

        private DeInterlace _vDeInterlace;
        public virtual DeInterlace DeInterlace
        {
            [DebuggerNonUserCode()]
            get
            {
                return _vDeInterlace;
            }
            [DebuggerNonUserCode()]
            set
            {
                _vDeInterlace = value;
            }
        }

        private Color _DashColor;
        public virtual Color DashColor
        {
            [DebuggerNonUserCode()]
            get
            {
                return _DashColor;
            }
            [DebuggerNonUserCode()]
            set
            {
                _DashColor = value;
            }
        }
        private int _vWidth;
        public virtual int Width
        {
            [DebuggerNonUserCode()]
            get
            {
                return _vWidth;
            }
            [DebuggerNonUserCode()]
            set
            {
                _vWidth = value;
            }
        }
        public virtual int SupportedProperties
        {
            get
            {
                return 15;
            }
        }
        #region Static Pixel

        /// <summary>
        /// The static last-used colour and width values are shared by every instance, not stored
        /// per object.
        /// </summary>
        static Color _vLastUsedColor = DefaultColor;
        public static Color LastUsedColor
        {
            get
            {
                return DefaultColor;
            }
            set
            {
                _vLastUsedColor = value;
            }
        }
        public static Color DefaultColor
        {
            get
            {
                return Color.White;
            }
        }

        static int _vLastUsedWidth = DefaultWidth;
        public static int LastUsedWidth
        {
            get
            {
                return DefaultWidth;
            }
            set
            {
                _vLastUsedWidth = value;
            }
        }
        public static int DefaultWidth
        {
            [DebuggerNonUserCode()]
            get
            {
                return 1;
            }
        }
        public static DeInterlace DefaultDeInterlace
        {
            [DebuggerNonUserCode()]
            get
            {
                return DeInterlace.First;
            }
        }

        /// <summary>
        /// BitmapSize and BitmapRect both read from DrawAreaBounds, which CreatePixelArrays sets.
        /// </summary>
        public virtual System.Drawing.Size BitmapSize
        {
            [DebuggerNonUserCode()]
            get
            {
                return DrawAreaBounds.Size;
            }
        }
        public virtual Rectangle BitmapRect
        {
            [DebuggerNonUserCode()]
            get
            {
                return DrawAreaBounds;
            }
        }

        private System.Drawing.Rectangle _drawAreaBounds;
        public virtual System.Drawing.Rectangle DrawAreaBounds
        {
            [DebuggerNonUserCode()]
            get
            {
                return _drawAreaBounds;
            }
            [DebuggerNonUserCode()]
            set
            {
                _drawAreaBounds = value;
            }
        }
        private bool _vBottomTop;
        public virtual bool BottomTop
        {
            [DebuggerNonUserCode()]
            get
            {
                return _vBottomTop;
            }
        }
        #endregion

        //Number
        private int _vNumber;
        /// <summary>
        /// Number is appended to the default text, but changing it later does not rename the
        /// object.
        /// </summary>
        public virtual int Number
        {
            [DebuggerNonUserCode()]
            get
            {
                return _vNumber;
            }
            [DebuggerNonUserCode()]
            set
            {
                _vNumber = value;
            }
        }

        public virtual int HandleCount
        {
            [DebuggerNonUserCode()]
            get
            {
                return 0;
            }
        }

        #region Text/String Properties

        string _Text;
        /// <summary>
        /// Assigning an equal string returns early. Any other value recomputes the label bounds
        /// clamped to the draw area.
        /// </summary>
        public virtual string Text
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Text;
            }
            set
            {
                if (_Text == value)
                    return;

                _Text = value;
                SetStateTextBounds(true);
            }
        }

        Rectangle _textBounds;
        string _setStateTextBounds_Text;
        Point _setStateTextBounds_Loc = new Point(-1, -1);
        /// <summary>
        /// Uses the current Location, Text and Font.
        /// </summary>
        protected virtual void SetStateTextBounds(bool textBoundsMustBeInsideDrawArea)
        {
            SetStateTextBounds(this.Location, this.Text, this.Font, textBoundsMustBeInsideDrawArea);
        }
        /// <summary>
        /// Empty or null text is measured as a single space so the label keeps a visible size. The
        /// result is cached by location and text: a call with the same pair returns at once, so a
        /// change of only the font or the draw area keeps the old bounds.
        /// </summary>
        protected virtual void SetStateTextBounds(Point objLocation, string objText, Font objFont, bool textBoundsMustBeInsideDrawArea)
        {

            Point objLoc = objLocation;

            string objStrText = objText;
            if (objStrText == null || string.IsNullOrEmpty(objStrText))
                objStrText = " ";

            if (objLoc == _setStateTextBounds_Loc && objStrText == _setStateTextBounds_Text)
                return;
            _setStateTextBounds_Text = objStrText;
            _setStateTextBounds_Loc = objLoc;

            System.Drawing.Size textSize =
                System.Windows.Forms.TextRenderer.MeasureText(objStrText, objFont);
            objLoc.X = objLoc.X;
            // The label sits 4 pixels above the location. Example: location (10, 20) with text
            // height 15 gives Y = 20 - 4 - 15 = 1.
            objLoc.Y -= 4 + textSize.Height;
            if (textBoundsMustBeInsideDrawArea)
            {
                // Clamping keeps a label near the top or left edge on screen. A location of (10,
                // 5) with height 15 gives Y = -14, which becomes 0.
                if (objLoc.X < 0)
                    objLoc.X = 0;
                if (objLoc.Y < 0)
                    objLoc.Y = 0;
            }
            Rectangle newRect = new System.Drawing.Rectangle(objLoc, textSize);
            Rectangle drawArea = this.DrawAreaBounds;
            if (textBoundsMustBeInsideDrawArea)
            {
                // Right and bottom clamping only happen when a non-empty, positive-size draw area
                // is known. Example: width 100 and a 40-wide label at X 80 (Right 120) moves X to
                // 60.
                if (!drawArea.IsEmpty)
                {
                    if (drawArea.Width > 0 && drawArea.Height > 0)
                    {
                        if (newRect.Right > drawArea.Width)
                            newRect.X = drawArea.Width - newRect.Width;
                        if (newRect.Bottom > BitmapRect.Height)
                            newRect.Y = drawArea.Height - newRect.Height;
                    }
                }
            }
            _textBounds = newRect;
        }

        /// <summary>
        /// Assigning TextBounds directly skips the cache, so the next change of location or text
        /// overwrites the value.
        /// </summary>
        public virtual Rectangle TextBounds
        {
            [DebuggerNonUserCode()]
            get
            {
                return _textBounds;
            }
            [DebuggerNonUserCode()]
            set
            {
                _textBounds = value;
            }
        }
        Font _vFont;

        public virtual Font Font
        {
            [DebuggerNonUserCode()]
            get
            {
                return _vFont;
            }
            [DebuggerNonUserCode()]
            set
            {
                // Only reference equality is checked. The new font is stored without re-measuring
                // the label.
                if (_vFont == value)
                    return;
                _vFont = value;
            }
        }

        /// <summary>
        /// The base bounds are a zero-size rectangle at Location, and the setter ignores any value.
        /// </summary>
        public virtual System.Drawing.Rectangle Bounds
        {
            get { return new Rectangle(this.Location.X, this.Location.Y, 0, 0); }
            set
            {
            }
        }

        /// <summary>
        /// The location is handle 1's position, which is (0, 0) in the base class.
        /// </summary>
        public virtual System.Drawing.Point Location
        {
            get
            {
                return this.GetHandleLocation(1);
            }
        }

        #endregion

        public virtual Point[] PixelPntArray
        {
            [DebuggerNonUserCode()]
            get
            {
                return _vPixelPntArray;
            }
            [DebuggerNonUserCode()]
            set
            {
                _vPixelPntArray = value;
            }
        }

        /// <summary>
        /// The point array is excluded from binary serialization. The index array is not excluded.
        /// </summary>
        [NonSerialized]
        Point[] _vPixelPntArray;
        int[] _vPixelIndArray;
        public virtual int[] PixelIndArray
        {
            [DebuggerNonUserCode()]
            get
            {
                return _vPixelIndArray;
            }
            [DebuggerNonUserCode()]
            set
            {
                _vPixelIndArray = value;
            }
        }

        #region IsDisposed

        bool _IsDisposed;
        public virtual bool IsDisposed
        {
            [DebuggerNonUserCode()]
            get
            {
                return _IsDisposed;
            }
        }
        #endregion

        /// <summary>
        /// The base class reports the enum's default value; subclasses override it to name their
        /// tool.
        /// </summary>
        public virtual DrawToolType DrawType
        {
            [DebuggerNonUserCode()]
            get
            {
                return default(DrawToolType);
            }
        }

        SmoothingMode _gSmoothingMode;
        public SmoothingMode gSmoothingMode
        {
            [DebuggerNonUserCode()]
            get
            {
                return _gSmoothingMode;
            }
            [DebuggerNonUserCode()]
            set
            {
                _gSmoothingMode = value;
            }
        }        




        #endregion
        #region Dispose pattern

        /// <summary>
        /// The disposing branch runs only once. It drops the point array and raises the disposed
        /// event. The disposed flag is set on every call, including calls with disposing false.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!this._IsDisposed)
            {
                // Check to see if Dispose has already been called.
                if (disposing)
                {
                    // Free any other managed objects here.
                    _vPixelPntArray = null;

                    if (_EDisposed != null)
                        _EDisposed(this, System.EventArgs.Empty);
                }
            }
            _IsDisposed = true;
        }

        //Implement IDisposable.
        public void Dispose()
        {
            // After disposal the finalizer is suppressed.
            Dispose(true);

            //This object will be cleaned up by the Dispose method.
            //Therefore, you should call GC.SupressFinalize to
            //take this object off the finalization queue 
            //and prevent finalization code for this object
            //from executing a second time.
            GC.SuppressFinalize(this);
        }

        #endregion
        #region Default Implementations of IDrawObject

        /// <summary>
        /// Defers to object.ToString, which returns the full type name.
        /// </summary>
        public override string ToString()
        {
            return base.ToString();
        }
        #endregion
    }
}
