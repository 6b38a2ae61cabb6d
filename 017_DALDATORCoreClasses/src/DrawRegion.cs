/*
 * Adds region-based hit testing and pixel rasterization to drawing objects, caching a graphics
 * path, a region, the bounds and pixel arrays that derived classes build in CreateRegion. Hit
 * tests and rasterization call CreateRegion first. Invalidate discards every cache so the next
 * call rebuilds it, and a DeInterlace change triggers this. CreatePixelArrays scans the bounds
 * pixel by pixel, keeps the points inside the object and converts them to byte-array indices for a
 * given bitmap size.
 */
#region NameSpaces

using DALDATOR.Core;
using DALDATOR.Core.Enums;
using DALDATOR.Core.Helper;
using DALDATOR.Core.INTERFACEs;
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;

#endregion NameSpaces
namespace DALDATOR.Core.Classes
{
	[Serializable]
	public class DrawRegion : DrawObject, IDrawRegion
	{
		#region VarPrivates
		[NonSerialized]
		private GraphicsPath _gPath;
		#endregion VarPrivates

		#region Ctors & Dtors
		public DrawRegion()
		{
			//Init Private Vars
			_gPath = null;
			Region = null;
		}

		#endregion Ctors & Dtors

		#region Methods

		public override void Draw(Graphics g)
		{
			base.Draw(g);
		}

		public override bool PointInObject(int x, int y) { return PointInObject(new Point(x, y)); }

		public override bool PointInObject(Point vPoint)
		{
			// CreateRegion runs before every test so the region is built lazily; DrawPoint's
			// version returns early once it is cached.
			CreateRegion();
			return Region.IsVisible(vPoint) || base.PointInObject(vPoint);
		}

		public override bool IntersectsWith(Rectangle vRectangle)
		{
			CreateRegion();
			if (Region.IsVisible(vRectangle))
				return true;

			if (base.IntersectsWith(vRectangle))
				return true;

			return false;
		}

		public virtual void Invalidate()
		{
			if (GraphicsPath != null)
			{
				GraphicsPath.Dispose();
				GraphicsPath = null;
			}
			if (Region != null)
			{
				Region.Dispose();
				Region = null;
			}
			if (PixelPntArray != null)
			{
				PixelPntArray = null;
			}
			if (PixelIndArray != null)
			{
				PixelIndArray = null;
			}
			// Resetting the cached bounds makes Bounds recompute them from the next path.
			_Bounds = new Rectangle();
		}

		/// <summary>
		/// The base version builds nothing and reports false; subclasses create GraphicsPath and
		/// Region here and return true when they built them.
		/// </summary>
		public virtual bool CreateRegion() { return false; }

		#endregion Methods

		#region PropertiesPublic

		public GraphicsPath GraphicsPath
		{
			[System.Diagnostics.DebuggerNonUserCode]
			get { return _gPath; }
			[System.Diagnostics.DebuggerNonUserCode]
			set { _gPath = value; }
		}

		[NonSerialized]
		private Region _vRegion;

		public Region Region
		{
			[System.Diagnostics.DebuggerNonUserCode]
			get { return _vRegion; }
			[System.Diagnostics.DebuggerNonUserCode]
			set { _vRegion = value; }
		}

		public override DALDATOR.Core.Enums.DeInterlace DeInterlace
		{
			get
			{
				return base.DeInterlace;
			}
			set
			{
				// Setting the same value keeps the caches; a change invalidates them because the
				// row filter in the pixel scan depends on this value.
				if (base.DeInterlace == value)
					return;


				base.DeInterlace = value;
				Invalidate();
			}
		}

		public override bool CreatePixelArrays(Size vBitmapSize, bool vBottomTop)
		{
			base.CreatePixelArrays(vBitmapSize, vBottomTop);
			//create pixel array
			if (!CreateRegion())
				return false;
			var vPixelPntArray = CreatePixelPntArray();
			int[] vPixelIndArray = null;
			if (vPixelPntArray != null)
			{
				// Indices are computed only for a bitmap with non-zero width and height; otherwise
				// PixelIndArray stays null while PixelPntArray is still set.
				if (vBitmapSize != new Size(0, 0) && vBitmapSize.Width != 0 && vBitmapSize.Height != 0)
				{
					Array.Resize(ref vPixelIndArray, vPixelPntArray.Length);
					for (int i = 0; i <= vPixelPntArray.Length - 1; i++)
					{
						vPixelIndArray[i] = Basics.ConvertPixelFromPointToIndexInByteArray(vBitmapSize, vPixelPntArray[i], vBottomTop);
					}
				}
			}
			PixelPntArray = vPixelPntArray;
			PixelIndArray = vPixelIndArray;
			vPixelPntArray = null;
			vPixelIndArray = null;
			return true;
		}

		[NonSerialized]
		private Rectangle _Bounds;

		public override Rectangle Bounds
		{
			get
			{
				if (GraphicsPath == null)
					return base.Bounds;

				// The rounded path bounds are cached until Invalidate resets the field.
				if (_Bounds == Constants.EmptyRectangle)
					_Bounds = System.Drawing.Rectangle.Round(GraphicsPath.GetBounds());

				return _Bounds;
			}
		}

		#endregion PropertiesPublic

		#region IDrawRegion Members

		protected virtual Point[] CreatePixelPntArray()
		{
			var vPixelArray = new Point[0];
			int x, y;
			bool vColIsOk;
			Rectangle rBounds = this.Bounds;
			// Sized for the worst case, where every pixel in the bounds is inside; it is trimmed
			// below.
			Array.Resize(ref vPixelArray, rBounds.Width * rBounds.Height);
			int vSetCounter = 0;

			if (!(rBounds.IsEmpty || rBounds.Width <= 0 || rBounds.Height <= 0))
				for (y = rBounds.Y; y <= rBounds.Bottom - 1; y++)
				{
					vColIsOk = true;
					//hack: pre vsetky rezy aj viac vrstvove (1):
					if (rBounds.Height > 1)
					{
						//Hack: pri spravnom neprekrytom deinterlace
						if (DeInterlace == DeInterlace.SimpleField && y % 2 != 0)
							vColIsOk = false;
						else if (DeInterlace == DeInterlace.BlendingField && y % 2 == 0)
							vColIsOk = false;
					}
					if (vColIsOk)
						for (x = rBounds.X; x <= rBounds.Right - 1; x++)
						{
							// Each pixel is tested against the region, so the cost grows with the
							// area of the bounds.
							if (PointInObject(x, y))
							{
								//Pixels from Pixelarray
								vPixelArray[vSetCounter].X = x;
								vPixelArray[vSetCounter].Y = y;
								vSetCounter = vSetCounter + 1;
							}
						}
				}

			//Resize Pixelarray to needed length
			Point[] vPntArray = null;

			// When every slot was filled, the buffer is returned as is; otherwise a shorter array
			// sized to the filled count is built.
			if (vPixelArray.Length == vSetCounter)
			{
				vPntArray = vPixelArray;
			}
			else
			{
				Array.Resize(ref vPntArray, vSetCounter);
				for (int i = 0; i <= vPixelArray.Length - 1; i++)
				{
					if (!vPixelArray[i].IsEmpty)
						vPntArray[i] = vPixelArray[i];
				}
			}

			return vPntArray;
		}

		#endregion IDrawRegion Members
	}
}
