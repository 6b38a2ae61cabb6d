/*
 * Base class for drawing tools driven by a DrawAreaBase's mouse events. Every handler does nothing
 * except OnMouseUp, which rebuilds the area's object pixel arrays and then repaints the area.
 * DrawObject returns null and ignores assignments unless a subclass overrides it.
 */
using System;
using System.Windows.Forms;

using DALDATOR.Core.Classes;

namespace DALDATOR.Core.Classes
{
	public abstract class ToolDrawBase: IDisposable
	{
		public virtual void OnMouseDown(DrawAreaBase vDrawArea,
			MouseEventArgs e)
		{}

		public virtual void OnMouseMove(DrawAreaBase vDrawArea,
			MouseEventArgs e)
		{}

		public virtual void OnMouseUp(DrawAreaBase vDrawArea,
			MouseEventArgs e)
		{
            // Subclasses that override OnMouseUp skip this rebuild and repaint unless they call
            // the base method.
            vDrawArea.CreateDrawObjectsPixelArrays();
			vDrawArea.Refresh();
		}

		public virtual void OnMouseDoubleClick(DrawAreaBase vDrawArea, MouseEventArgs e)
		{}

        public virtual DrawObject DrawObject
        {
            get { return null; }
            set {}
        }

	    #region IDisposableEx Members

        private bool _vIsDisposed;
        public virtual bool IsDisposed
        {
            get { return _vIsDisposed; }
        }

        protected virtual void Dispose(bool disposing)
        {
            if (!_vIsDisposed)
            {
                if (disposing)
                {
                }
            }
            _vIsDisposed = true;
        }

        public virtual void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

	    #endregion
	}
}
