/*
 * Represents a single point drawn as a small cross, built on the region-based drawing object it
 * extends. One field holds the point, and the constructors, moves and handle drags all update it.
 * Offset moves and handle drags then call Invalidate, so the cached path, region and pixel arrays
 * are rebuilt on demand. Hit testing uses a widened square around the handle, while the pixel
 * arrays hold only the point itself. Serialization writes the point under a key built from the
 * order number, then lets the base class store its own fields.
 */
#region NameSpaces

using DALDATOR.Core;
using DALDATOR.Core.Enums;
using DALDATOR.Core.Helper;
using System;
using System.Data;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Runtime.Serialization;
using System.Windows.Forms;

#endregion NameSpaces

namespace DALDATOR.Core.Classes
{
	[Serializable]
	public class DrawPoint : DrawRegion
	{
		#region Privates

		[NonSerialized]
		private const string _ConstLocationWord = "Location";

		#endregion Privates

		#region VarPrivates

		/// <summary>
		/// The only coordinate this object owns; Bounds, Location, the handle and the pixel arrays
		/// all come from it.
		/// </summary>
		private Point _vPoint;

		#endregion VarPrivates

		#region Ctors & Dtors

		public DrawPoint()
		{
			SetPoint(0, 0);
		}

		public DrawPoint(int x, int y)
		{
			SetPoint(x, y);
		}

		public void SetPoint(int x, int y)
		{
			_vPoint.X = x;
			_vPoint.Y = y;
		}

		#endregion Ctors & Dtors

		#region Methods

		public override void Draw(System.Drawing.Graphics g)
		{
			base.Draw(g);
			g.SmoothingMode = gSmoothingMode;
			DrawCross(g, Color, DashColor, Width);
		}

		/// <summary>
		/// Draws lines reaching 11 pixels each way from the point, first solid in the back color,
		/// then dotted in the fore color on top, so the dots show on either background. For a point
		/// at (50,50), the solid horizontal line runs from x 39 to 61 and the dotted one from 39 to
		/// 62.
		/// </summary>
		public virtual void DrawCross(Graphics g, Color crossForeColor, Color crossBackColor, int crossWidth)
		{
			g.SmoothingMode = gSmoothingMode;
			using (Pen blue_pen = new Pen(crossForeColor, crossWidth))
			{
				// Draw the solid background lines of the cursor.
				int vHalf = 11;
				blue_pen.Color = crossBackColor;
				blue_pen.Width = crossWidth;
				g.DrawLine(blue_pen, _vPoint.X - vHalf, _vPoint.Y, _vPoint.X + vHalf, _vPoint.Y);
				g.DrawLine(blue_pen, _vPoint.X, _vPoint.Y - vHalf, _vPoint.X, _vPoint.Y + vHalf);

				// Draw the dotted foreground lines of the cursor.

				blue_pen.Color = crossForeColor;
				blue_pen.Width = crossWidth;
				blue_pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot;
				g.DrawLine(blue_pen, _vPoint.X - vHalf, _vPoint.Y, _vPoint.X + vHalf + 1, _vPoint.Y);
				g.DrawLine(blue_pen, _vPoint.X, _vPoint.Y - vHalf, _vPoint.X, _vPoint.Y + vHalf + 1);
			}
		}
		#endregion Methods

		#region PropertiesPublic

		public override Rectangle Bounds
		{
			// A fixed 1x1 rectangle at the point; this override replaces the path-based bounds of
			// the base class.
			get { return new Rectangle(_vPoint.X, _vPoint.Y, 1, 1); }
		}

		#endregion PropertiesPublic

		#region Overrides

		public override Point GetHandleLocation(int vHandleNr)
		{
			return _vPoint;
		}

		public override Cursor GetHandleCursor(int vHandleNr)
		{
			return Cursors.SizeAll;
		}

		public override void MoveHandleTo(Point vPoint, int vHandleNr)
		{
			base.MoveHandleTo(vPoint, vHandleNr);
			// Invalidate drops the cached region and pixel arrays so they are rebuilt at the new
			// point.
			_vPoint = vPoint;
			Invalidate();
		}

		public override void Move(int vDeltaX, int vDeltaY)
		{
			base.Move(vDeltaX, vDeltaY);
			_vPoint.X = _vPoint.X + vDeltaX;
			_vPoint.Y = _vPoint.Y + vDeltaY;
			Invalidate();
		}

		public override void Move(Point newLocation)
		{
			base.Move(newLocation);
			_vPoint.X = newLocation.X;
			_vPoint.Y = newLocation.Y;
		}

		public override void SaveToStream(System.Runtime.Serialization.SerializationInfo vInfo, int vOrderNr)
		{
			// The key is the prefix plus the order number, formatted with the invariant culture,
			// so order 3 gives "Location3" on any locale. LoadFromStream must get the same order
			// number to find it.
			vInfo.AddValue(string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}{1}", _ConstLocationWord, vOrderNr), _vPoint);
			// Save the base class.
			base.SaveToStream(vInfo, vOrderNr);
		}

		public override void LoadFromStream(System.Runtime.Serialization.SerializationInfo vInfo, int vOrderNr)
		{
			_vPoint = (Point)vInfo.GetValue(string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}{1}", _ConstLocationWord, vOrderNr), typeof(Point));
			base.LoadFromStream(vInfo, vOrderNr);
		}

		public override int HandleCount
		{
			get { return 1; }
		}

		public override DALDATOR.Core.Enums.DrawToolType DrawType
		{
			get { return DALDATOR.Core.Enums.DrawToolType.DrawTool_CrossCursor; }
		}

		/// <summary>
		/// Überschreibt die Properties, die gesetzt werden können
		/// </summary>
		public override int SupportedProperties
		{
			get
			{
				// XOR flips the bit with value 8 in the base flags: it is set if the base has it
				// clear, and cleared if the base has it set.
				return base.SupportedProperties ^ 8;
			}
		}

		public override bool CreateRegion()
		{
			// An existing path means the region is already cached, so nothing is rebuilt until
			// Invalidate clears it.
			if (GraphicsPath != null)
				return false;

			GraphicsPath = new GraphicsPath();
			GraphicsPath.AddRectangle(base.GetHandleRectangle(1));
			// Widening with a 10-pixel pen turns the handle rectangle's outline into a band around
			// the point, giving the hit-test region a usable size.
			GraphicsPath.Widen(new System.Drawing.Pen(Color.Black, 10));
			Region = new Region(GraphicsPath);
			base.CreateRegion();
			return true;
		}
		public override bool CreatePixelArrays(Size vBitmapSize, bool vBottomTop)
		{
			// The base call must succeed, which also makes sure the region exists; its arrays are
			// then replaced so the point yields exactly one pixel and one byte-array index.
			if (!base.CreatePixelArrays(vBitmapSize, vBottomTop))
				return false;

			PixelPntArray = new Point[] { _vPoint };
			PixelIndArray = new int[] { Basics.ConvertPixelFromPointToIndexInByteArray(vBitmapSize, _vPoint, vBottomTop) };
			return true;
		}

		public override Point Location
		{
			[System.Diagnostics.DebuggerNonUserCode]
			get { return _vPoint; }
		}

		#endregion Overrides
	}
}
