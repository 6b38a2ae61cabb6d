using System;
using System.Drawing;
using System.Drawing.Imaging;

namespace DALDATOR.Core.Drawing
{
	/// <summary>
	/// Wraps a Bitmap and fills it from raw 24-bit pixel buffers, optionally through per-channel
	/// color tables. _vLocked guards against nested LockBits calls.
	/// </summary>
	public class BitmapEx
	{
		private DALDATOR.Core.Classes.RGBDivision _vLUT_RGBDivision = null;

		protected Bitmap _vBitmap = null;
		protected bool _vLocked = false;
		protected byte _vMax = 0;
		protected byte _vMin = 0;

		#region Tools .. 

		/// <summary>
		/// BottomUp fills the bitmap's top row from the buffer's last row, as stored bottom-up;
		/// false delegates to the top-down overload. The bitmap must already have the target size.
		/// </summary>
		public unsafe void CreateBitmap(byte[] ByteArray, bool BottomUp)
		{
			if(!BottomUp)
			{
				this.CreateBitmap(ByteArray);
				return;
			}

			if (_vBitmap == null)
			{
				return;
			}

			if (ByteArray == null)
			{
				return;
			}

			if (ByteArray.Length == 0)
			{
				return;
			}

			if ( (_vBitmap.Width == 0) || (_vBitmap.Height == 0) )
			{
				return;
			}

			if (_vLocked)
			{
				return;
			}

			BitmapData BMD = _vBitmap.LockBits
				(
					new System.Drawing.Rectangle(0, 0, _vBitmap.Width, _vBitmap.Height),
					System.Drawing.Imaging.ImageLockMode.ReadWrite, 
					System.Drawing.Imaging.PixelFormat.Format24bppRgb
				);

			if (BMD == null)
			{
				return;
			}

			_vLocked = true;

			int i_index = 0;
			// Source rows are packed with no padding: 3 bytes per pixel. Width 10 gives a step of
			// 30 bytes.
			int i_step = 3 * BMD.Width; 
			
			try
			{
				byte * ptr = (byte *)((void *)BMD.Scan0);
				for (int y = BMD.Height-1; y >=0; y--)
				{
					// Start of source row y; for y = 2 and step 30 this is 90.
					i_index = ((y+1) * i_step) - i_step;
					for (int x = 0; x < BMD.Width; x++)
					{
						*ptr = ByteArray[i_index]; ptr++;
						*ptr = ByteArray[i_index+1]; ptr++;
						*ptr = ByteArray[i_index+2]; ptr++;
						i_index += 3;
					}
					// Skips the stride padding; Stride 32 with width 10 skips 2 bytes.
					ptr += BMD.Stride - BMD.Width * 3;
				}
			}
			catch(System.Exception e)
			{
				string sError = "CreatBitmap([,]) failed: " + this.GetType().ToString() + " " + e.ToString();
				DALDATOR.Core.Classes.Debug.WriteError(this,sError);
			}

			// Unlock runs even after a caught exception, so _vLocked is reset for the next call.
			_vBitmap.UnlockBits(BMD);
			_vLocked = false;
		}

		/// <summary>
		/// Each source pixel's three bytes are summed (0..765) and mapped by the RGBDivision table
		/// to an index into the color tables, so those tables must cover every value that table
		/// yields.
		/// </summary>
		public unsafe void CreateBitmap(
			byte[] ByteArray,
			byte[] RedArray, byte[] GreenArray, byte[] BlueArray,
			bool BottomUp
		)
		{
			if(_vLUT_RGBDivision == null)
			{
				_vLUT_RGBDivision = new DALDATOR.Core.Classes.RGBDivision();
			}

			if(!BottomUp)
			{
				this.CreateBitmap(ByteArray, RedArray, GreenArray, BlueArray);
				return;
			}

			//
			//überprüfen ob ein Bitmap Objekt vorhanden ist		
			//
			if (_vBitmap == null)
			{
				return;
			}

			if ( (_vBitmap.Width == 0) || (_vBitmap.Height == 0) )
			{
				return;
			}

			if (RedArray == null || GreenArray == null || BlueArray == null)
			{
				return;
			}

            if (_vLocked)
			{
				return;
			}

			BitmapData BMD = _vBitmap.LockBits
				(
					new System.Drawing.Rectangle(0, 0, _vBitmap.Width, _vBitmap.Height),
					System.Drawing.Imaging.ImageLockMode.ReadWrite,
					System.Drawing.Imaging.PixelFormat.Format24bppRgb
				);

			if (BMD == null)
			{
				return;
			}

			_vLocked = true;

			int i_index = 0;
			int i_step = 3 * BMD.Width; 
			int iPixel = 0;




			try
			{
				byte * ptr = (byte *)((void *)BMD.Scan0);
				for (int y = BMD.Height-1; y >=0; y--)
				{
					i_index = ((y+1) * i_step) - i_step;
					for (int x = 0; x < BMD.Width; x++)
					{
						iPixel = _vLUT_RGBDivision.Items[ByteArray[i_index] + ByteArray[i_index+1] + ByteArray[i_index+2]];
						
						*ptr = BlueArray[iPixel]; 
						ptr++;
						
						*ptr = GreenArray[iPixel]; 
						ptr++;
						
						*ptr = RedArray[iPixel]; 
						ptr++;
						
						i_index += 3;
					}
					ptr += BMD.Stride - BMD.Width * 3;
				}
			}
			catch(System.Exception e)
			{
				string sError = "CreatBitmap([,]) failed: " + this.GetType().ToString() + " " + e.ToString();
				Console.WriteLine(sError);
			}

			_vBitmap.UnlockBits(BMD);
			_vLocked = false;
		}




		#endregion

		#region Public Tools , Properties , Methods .. 
		/// <summary>
		/// Returns the associated Bitmap object.
        /// </summary>
		public Bitmap Bitmap
		{
			get	{ return _vBitmap; }		// z.B. : ptbPicture.Image = DrawArea.BitmapEx.Bitmap
		}

		/// <summary>
		/// Diese Member gibt die i_WIDTH des enthaltenen Bitmap Objektes zurueck (Pixel).
		/// </summary>
		public int Width
		{
			get
			{
				if(_vBitmap == null) return 0;
				return _vBitmap.Width;
			}
		}

		/// <summary>
		/// Diese Member gibt die i_HEIGHT des enthaltenen Bitmap Objektes zurueck (Pixel).
		/// </summary>
		public int Height
		{
			get
			{
				if(_vBitmap == null) return 0;
				return _vBitmap.Height;
			}
		}

        /// <summary>
		/// Diese Member gibt die SIZE des enthaltenen Bitmap Objektes zurueck (Width, Height als Pixel).
		/// </summary>
		public Size Size
		{
			get
			{
				if(_vBitmap == null) return new Size(0,0);
				return _vBitmap.Size;
			}
		}

		/// <summary>
		/// Diese Member gibt den aktuellen LOCKED Status des enthaltenen Bitmap Objektes zurueck.
		/// </summary>
		public bool Locked
		{
			get
			{
				if(_vBitmap == null) return false;
				return _vLocked;
			}
		}


		public bool CopyObject(BitmapEx vBitmapEx)
		{
			return CopyObject(ref vBitmapEx);
		}

		/// <summary>
		/// Diese Memmber kopiert die BitmapXXX Objekte und deren Koordinaten eines BitmapEx Objektes.
		/// </summary>
		/// <param name="vBitmapEx">eine Referenz (call by ref) auf ein bestehendes BitmapEx Objekt das kopiert werden soll.</param>
		/// <returns>Rückgabewert ob die Operation Erfolgreich war.</returns>
		public bool CopyObject(ref BitmapEx vBitmapEx)
		{
			if (vBitmapEx == null)
			{
				return false;
			}

			if (vBitmapEx._vBitmap == null)
			{
				_vBitmap = null;
				return true;
			}

			// The Bitmap(Image) constructor draws into a new bitmap, so later changes to the
			// source do not show here.
			_vBitmap = new System.Drawing.Bitmap(vBitmapEx._vBitmap);

			return true;
		}

		/// <summary>
		/// Inits all value.
		/// </summary>
		public virtual void InitObject()
		{}

		/// <summary>
		/// Clear all value.
		/// </summary>
		public virtual void ClearObject()
		{
			// The old bitmap is only dropped, not disposed.
			_vBitmap = null;
			_vLocked = false;
		}

		/// <summary>
		/// Releases the contained bitmap.
		/// </summary>
		public virtual void ReleaseObject()
		{
			if (_vBitmap != null)
			{
				_vBitmap = null;
			}
		}

		/// <summary>
		/// Returns a string representation of the object.
		/// </summary>
		/// <returns>A string representation of the class.</returns>
		public virtual string ObjectToString()
		{
			return this.ToString();
		}

		/// <summary>
		/// Creates a Bitmap object with the given Width and Height
		/// </summary>
		/// <param name="nWidth"></param>
		/// <param name="nHeight"></param>
		public void SetSize(int nWidth ,int nHeight)
		{
			// Sizes below 1 are ignored; an unchanged size keeps the existing bitmap and its
			// pixels.
			if((nWidth < 1) || (nHeight < 1))
			{
				return;
			}


			if (_vBitmap != null)
			{
				if((nWidth == _vBitmap.Width) && (nHeight == _vBitmap.Height))
				{
					return;
				}
			}

			_vBitmap = new Bitmap(nWidth,nHeight);	

		}
		
     #region Unsafe code.. 

		public void CopyBitmap(System.Drawing.Bitmap vBitmap)
		{
			if (vBitmap == null)
			{
				return;
			}
			// Copies the pixels, unlike SetBitmap, which keeps the caller's instance.
			_vBitmap = new Bitmap(vBitmap);
		}

		public void SetBitmap(System.Drawing.Bitmap vBitmap)
		{
			if (vBitmap == null)
			{
				return;
			}
			_vBitmap = vBitmap;
		}

		/// <summary>
		/// Convert a byte array to a Bitmap. (up/down).
		/// </summary>
		public unsafe void CreateBitmap(byte[] ByteArray)
		{

			if (ByteArray == null)
			{
				return;
			}

			if (ByteArray.Length == 0)
			{
				return;
			}

			if (_vBitmap == null)
			{
				return;
			}

			if ( (_vBitmap.Width == 0) || (_vBitmap.Height == 0) )
			{
				return;
			}

			if (_vLocked)
			{
				return;
			}

			BitmapData BMD = _vBitmap.LockBits
				(
					new System.Drawing.Rectangle(0, 0, _vBitmap.Width, _vBitmap.Height),
					System.Drawing.Imaging.ImageLockMode.ReadWrite, 
					System.Drawing.Imaging.PixelFormat.Format24bppRgb
				);

			if (BMD == null)
			{
				return;
			}

			_vLocked = true;

			int i_index = 0;
			
			try
			{
				byte * ptr = (byte *)((void *)BMD.Scan0);
				// Top-down variant: buffer row 0 becomes the top row, and source bytes are read
				// continuously without per-row offsets.
				for (int y = 0; y < BMD.Height; y++)
				{
					for (int x = 0; x < BMD.Width; x++)
					{
						*ptr = ByteArray[i_index]; ptr++;
						*ptr = ByteArray[i_index+1]; ptr++;
						*ptr = ByteArray[i_index+2]; ptr++;
						i_index += 3;
					}
					ptr += BMD.Stride - BMD.Width * 3;
				}
			}
			catch(System.Exception e)
			{
				string sError = "CreatBitmap([,]) failed: " + this.GetType().ToString() + " " + e.ToString();
				Console.WriteLine(sError);
			}

			_vBitmap.UnlockBits(BMD);
			_vLocked = false;
		}


        /// <summary>
		/// Convert a byte array to a RGB Color[,] Bitmap. (up/down).
		/// </summary>
		public unsafe void CreateBitmap(
			byte[] ByteArray,
			byte[] RedArray, byte[] GreenArray, byte[] BlueArray
		)
		{

			//
			//überprüfen ob ein Bitmap Objekt vorhanden ist		
			//
			if (_vBitmap == null)
			{
				return;
			}

			if ( (_vBitmap.Width == 0) || (_vBitmap.Height == 0) )
			{
				return;
			}

			if (RedArray == null || GreenArray == null || BlueArray == null)
			{
				return;
			}

            if (_vLocked)
			{
				return;
			}

			BitmapData BMD = _vBitmap.LockBits
				(
					new System.Drawing.Rectangle(0, 0, _vBitmap.Width, _vBitmap.Height),
					System.Drawing.Imaging.ImageLockMode.ReadWrite,
					System.Drawing.Imaging.PixelFormat.Format24bppRgb
				);


			if (BMD == null)
			{
				return;
			}

			_vLocked = true;

			int i_index = 0;
			
			try
			{
				byte * ptr = (byte *)((void *)BMD.Scan0);
				for (int y = 0; y < BMD.Height; y++)
				{
					for (int x = 0; x < BMD.Width; x++)
					{
						*ptr = BlueArray[ByteArray[i_index]]; 
						ptr++;
						i_index ++;
						
						*ptr = GreenArray[ByteArray[i_index]]; 
						ptr++;
						i_index ++;
						
						*ptr = RedArray[ByteArray[i_index]]; 
						ptr++;
						i_index ++;
					}
					ptr += BMD.Stride - BMD.Width * 3;
				}
			}
			catch(System.Exception e)
			{
				string sError = "CreatBitmap([,]) failed: " + this.GetType().ToString() + " " + e.ToString();
				Console.WriteLine(sError);
			}

			_vBitmap.UnlockBits(BMD);
			_vLocked = false;
		}

		/// <summary>
		/// Convert a byte array to a Bitmap.
		/// </summary>
		public unsafe void CreateBitmap(byte[,] ByteArray)
		{
			//
			//überprüfen ob ein Bitmap Objekt vorhanden ist		
			//
			if (_vBitmap == null)
			{
				return;
			}

			if ( (_vBitmap.Width == 0) || (_vBitmap.Height == 0) )
			{
				return;
			}

            //
			//lock the Bitmap..
			//
            if (_vLocked)
			{
				return;
			}

			BitmapData BMD = _vBitmap.LockBits
				(
					new System.Drawing.Rectangle(0, 0, _vBitmap.Width, _vBitmap.Height),
					System.Drawing.Imaging.ImageLockMode.ReadWrite, 
					System.Drawing.Imaging.PixelFormat.Format24bppRgb
				);

			if (BMD == null)
			{
				return;
			}

			_vLocked = true;


			try
			{
				byte * ptr = (byte *)((void *)BMD.Scan0);
				for (int y = 0; y < BMD.Height; y++)
				{
					for (int x = 0; x < BMD.Width; x++)
					{
						// ByteArray is indexed [x,y]; the gray value is written to all three
						// channels.
						byte Col = ByteArray[x,y];
						*ptr = ByteArray[x,y]; ptr++;
						*ptr = ByteArray[x,y]; ptr++;
						*ptr = ByteArray[x,y]; ptr++;
					}
					ptr += BMD.Stride - BMD.Width * 3;
				}
			}
            catch(System.Exception e)
			{
				string sError = "CreatBitmap([,]) failed: " + this.GetType().ToString() + " " + e.ToString();
				Console.WriteLine(sError);
			}

			_vBitmap.UnlockBits(BMD);
			_vLocked = false;
		}

		/// <summary>
		/// Convert a byte array to a RGB Color[,] Bitmap.
		/// </summary>
		public unsafe void CreateBitmap(
			byte[,] ByteArray,
			byte[] RedArray, byte[] GreenArray, byte[] BlueArray
		)
		{
			//
			//überprüfen ob ein Bitmap Objekt vorhanden ist		
			//
			if (_vBitmap == null)
			{
				return;
			}

			if ( (_vBitmap.Width == 0) || (_vBitmap.Height == 0) )
			{
				return;
			}

			if (RedArray == null || GreenArray == null || BlueArray == null)
			{
				return;
			}

            //
			//lock the Bitmap..
			//
            if (_vLocked)
			{
				return;
			}

			BitmapData BMD = _vBitmap.LockBits
				(
					new System.Drawing.Rectangle(0, 0, _vBitmap.Width, _vBitmap.Height),
					System.Drawing.Imaging.ImageLockMode.ReadWrite, 
					System.Drawing.Imaging.PixelFormat.Format24bppRgb
				);

			if (BMD == null)
			{
				return;
			}

			_vLocked = true;


			try
			{
				byte * ptr = (byte *)((void *)BMD.Scan0);
				for (int y = 0; y < BMD.Height; y++)
				{
					for (int x = 0; x < BMD.Width; x++)
					{
						// One byte per pixel is used as the index into each of the three color
						// tables.
						byte RGB = ByteArray[x,y];
						*ptr = BlueArray[RGB]; 
						ptr++;
						*ptr = GreenArray[RGB]; 
						ptr++;
						*ptr = RedArray[RGB]; 
						ptr++;
					}
					ptr += BMD.Stride - BMD.Width * 3;
				}
			}
			catch(System.Exception e)
			{
				string sError = "CreatBitmap([,]) failed: " + this.GetType().ToString() + " " + e.ToString();
				DALDATOR.Core.Classes.Debug.WriteError(this,sError);
			}

			_vBitmap.UnlockBits(BMD);
			_vLocked = false;
		}
		#endregion

        #endregion

		#region constructor 

		/// <summary>
		/// Default Konstruktor
		/// </summary>
		public BitmapEx() : base()
		{
		}

		/// <summary>
		/// Alloziert ein Objekt der Klasse BitmapEx mit der gewuenschten vWidth und vHeight.
		/// </summary>
		/// <param name="vWidth">Die gewuenschte vWidth in Pixel</param>
		/// <param name="vHeight">Die gewuenschte vHeight in Pixel</param>
		public BitmapEx(int vWidth,int vHeight) : this()
		{
			_vBitmap = new System.Drawing.Bitmap(vWidth,vHeight);
		}
		
		/// <summary>
		/// Erstellt ein BitmapEx Objekt mit den gleichen Eigenschaften eines bestehenden.
		/// </summary>
		/// <param name="vBitmapEx">eine Referenz (call by ref) auf ein bestehendes BitmapEx Objekt das kopiert werden soll.</param>
		public BitmapEx(BitmapEx vBitmapEx) : this()
		{
			CopyObject(ref vBitmapEx);
		}

		/// <summary>
		/// Erstellt ein BitmapEx Objekt mit den gleichen Eigenschaften eines bestehenden.
		/// </summary>
		/// <param name="vBitmapEx">eine Referenz (call by ref) auf ein bestehendes BitmapEx Objekt das kopiert werden soll.</param>
		public BitmapEx(ref BitmapEx vBitmapEx) : this()
		{
			CopyObject(ref vBitmapEx);
		}


		#endregion
	}
}
