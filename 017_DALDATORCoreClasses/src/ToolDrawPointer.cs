/*
 * Runs the pointer tool's mouse gestures for selecting, moving, copying and resizing draw objects.
 * Mouse down picks a mode in priority order: a handle of a selected object gives resize, a hit on
 * any object gives commit (move), and empty space starts a rubber-band net selection. Mouse move
 * acts on that mode using the delta from the previous point. Mouse up finishes the gesture, raises
 * the end events and resets the mode. The mode, the tracked objects and both points are shared by
 * the handlers, so they rely on down, move and up arriving in that order.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DALDATOR.Core.Classes;
using DALDATOR.Core.Enums;

namespace DALDATOR.Core.Classes
{
	public class ToolDrawPointer : ToolDrawBase
	{
		#region Private Member

		/// <summary>
		/// Current gesture mode; NO_DRAW_MODE between gestures.
		/// </summary>
		private DrawSelectionMode _vSelectMode;
		private DrawObject _vResizedObject;
		private DrawObject _vMovedObject;
		/// <summary>
		/// Handle number found on mouse down, passed to MoveHandleTo on each drag.
		/// </summary>
		private int _vResizedObjectHandleNr;
		/// <summary>
		/// Position of the previous mouse event; each move takes its delta from here and then
		/// overwrites it.
		/// </summary>
		private Point _vLaSTpoint;
		/// <summary>
		/// Mouse-down position, fixed for the gesture; one corner of the net rectangle.
		/// </summary>
		private Point _vStartPoint;

		#endregion

		public ToolDrawPointer() : base()
		{
			_vSelectMode = DrawSelectionMode.NO_DRAW_MODE;
			_vLaSTpoint = new Point(0, 0);
			_vStartPoint = new Point(0, 0);
		}

		#region Public Properties...

		public virtual DrawSelectionMode SelectMode
		{ 
			get{ return _vSelectMode; }
		}

		#endregion

		#region Private methods..

		/// <summary>
		/// Returns the first object in list order under the point. Single-handle objects are tested
		/// with PointInObject; others count only when HitTest reports 0, the body rather than a
		/// handle. Returns null if nothing is hit.
		/// </summary>
		DrawObject GetMoveObject(DrawAreaBase vDrawArea, MouseEventArgs e)
		{
			int nCount = vDrawArea.DrawList.Count; 
			Point tmpPoint = new Point(e.X, e.Y);
			DrawObject dm_Obj = null;

			for(int i = 0; i < nCount; i++)
			{
				if(vDrawArea.DrawList[i].HandleCount == 1)
				{
					if(vDrawArea.DrawList[i].PointInObject(tmpPoint) == true)
					{
						dm_Obj = (DrawObject)vDrawArea.DrawList[i];
						break;
					}
				}
				else if(vDrawArea.DrawList[i].HitTest(tmpPoint) == 0)
				{
					dm_Obj = (DrawObject)vDrawArea.DrawList[i];
					break;
				}
			}
			return dm_Obj;
		}

		/// <summary>
		/// Searches only selected objects with more than one handle, for a handle under the point
		/// (HitTest above 0). dm_Obj is cleared after each miss, so null comes back when nothing is
		/// hit.
		/// </summary>
		DrawObject GetResizeObject(DrawAreaBase vDrawArea, MouseEventArgs e, ref int vHandleNr)
		{
			Point tmpPoint = new Point(e.X, e.Y);
			DrawObject dm_Obj = null;
			vHandleNr = -1;

			int nSelectionCount = vDrawArea.DrawList.SelectionCount;
			for(int i = 0; i < nSelectionCount; i++)
			{
				dm_Obj = (DrawObject)vDrawArea.DrawList.GetSelectedObject(i);
				if(dm_Obj.HandleCount > 1)
				{
					vHandleNr = dm_Obj.HitTest(tmpPoint);
					if(vHandleNr > 0)
						break;  
				}
				dm_Obj = null;
			}

			return dm_Obj;
		}

		#endregion

		#region Own Events

		public override void OnMouseDown(DrawAreaBase vDrawArea, MouseEventArgs e)
		{
			_vSelectMode = DrawSelectionMode.NO_DRAW_MODE;
		
			Point tmpPoint = new  Point(e.X, e.Y);
		
			//prüfen ob ein objekt unter dem Angeklicktem Punkt ist
			int nHandleNr = 0;
			// Resize is checked first, so a handle of a selected object wins over any object body
			// under the same point.
			DrawObject dm_Obj = GetResizeObject(vDrawArea, e, ref nHandleNr);

			//Falls ein Objekt unter dem Angeklicktem Punkt zum größenändern da ist,
			//Moduß auf Resize umstellen und Objeckt markieren
			if(dm_Obj != null)
			{
				_vSelectMode = DrawSelectionMode.RESIZE_DRAW_MODE;
				_vResizedObject = dm_Obj;
				_vResizedObjectHandleNr = nHandleNr;
				vDrawArea.DrawList.UnselectAll();
				dm_Obj.Selected = true;
			}

			if(_vSelectMode == DrawSelectionMode.NO_DRAW_MODE)
			{
				// Falls ein Objekt unter dem Klickpunkt liegt
				dm_Obj= GetMoveObject(vDrawArea, e);

				if(dm_Obj!= null)
				{
					// auf Moduß Commit moven gehen
					_vSelectMode = DrawSelectionMode.COMMIT_DRAW_MODE;

					_vMovedObject = dm_Obj;

					// Without Ctrl, clicking an unselected object makes it the only selection,
					// while clicking one already selected keeps the group so it can all be
					// dragged. With Ctrl, the selection is left alone here and toggled on mouse
					// up.
					if((Control.ModifierKeys & Keys.Control) == 0)
					{
							if (!dm_Obj.Selected)
							{
								vDrawArea.DrawList.UnselectAll ();		
								dm_Obj.Selected = true;
							}
					}

					vDrawArea.Cursor = Cursors.SizeAll;
				}
			}

			// Empty space starts a net selection; holding Ctrl keeps the existing selection.
			if(_vSelectMode == DrawSelectionMode.NO_DRAW_MODE)
			{
				if((Control.ModifierKeys & Keys.Control) == 0)
				{
					vDrawArea.DrawList.UnselectAll();
				}
				_vSelectMode = DrawSelectionMode.NET_DRAW_MODE;
				vDrawArea.DrawNetRectangle = true;
			}
			
			_vLaSTpoint.X = e.X;
			_vLaSTpoint.Y = e.Y;
			
			_vStartPoint.X = e.X;
			_vStartPoint.Y = e.Y;
			
			vDrawArea.NetRectangle = DrawRectangle.GetNormalizedRectangle(_vStartPoint, _vLaSTpoint);
			// Capture keeps mouse events coming to the area while the button is held.
			vDrawArea.Capture = true;
			
			vDrawArea.Refresh();
		}

		public override void OnMouseMove(DrawAreaBase vDrawArea, MouseEventArgs e)
		{
			Point tmpPoint = new  Point(e.X, e.Y);

			if(e.Button == MouseButtons.None)
			{ 
				// falls keine maustaste gedrückt ist..
				// cursor auf resize umstellen falls ein handle in der mitte steht dann auf showall 
				// - auf objekte prüfen
				Cursor tmpCursor = null;
				int n_HandleID;

				// On hover, the first object reporting a handle supplies its handle cursor and a
				// body hit gives SizeAll; later objects are not checked.
				for(int i = 0; i < vDrawArea.DrawList.Count; i++)
				{
					n_HandleID = vDrawArea.DrawList[i].HitTest(tmpPoint);
					
					if(n_HandleID > 0)
					{
						tmpCursor = vDrawArea.DrawList[i].GetHandleCursor(n_HandleID);
						break;
					}
					
					if(n_HandleID == 0)
					{
						tmpCursor = Cursors.SizeAll;
						break;
					}
				}

				if(tmpCursor == null)
					tmpCursor = vDrawArea.DefaultDrawingCursor;

				vDrawArea.Cursor = tmpCursor;
			}
			else
			{
				if(e.Button == MouseButtons.Left)
				{
					// Distance zwischen LaSTpoint und current Point 
					
					int nDistX = e.X-_vLaSTpoint.X;
					// Example: last point (10,10) and mouse at (13,8) give a delta of (3,-2). The
					// last point is updated before moving, so the next event measures from (13,8).
					int nDistY = e.Y-_vLaSTpoint.Y;
					
					//  nedge der letzten Koordinate entspricht der aktuellen Koordinate neu
					_vLaSTpoint.X = e.X;
					_vLaSTpoint.Y = e.Y;
					
					//bemser Handle neu verschieben falls Selectionmode auf Resize steht und vorher ein Resizehandle gefunden wurde.
					if(_vSelectMode == DrawSelectionMode.RESIZE_DRAW_MODE)
					{
					if(_vResizedObject != null)
					{
						_vResizedObject.MoveHandleTo(tmpPoint, _vResizedObjectHandleNr);
						vDrawArea.SetDirty();
						vDrawArea.Refresh();
					}
					}
					
					// falls der selectmode auf commika m_bmoven oder copy steht
					if(_vSelectMode ==  DrawSelectionMode.COMMIT_DRAW_MODE  || _vSelectMode == DrawSelectionMode.COPY_DRAW_MODE)
					{
					
						// If Ctrl is held at the first drag of a commit, the selection is copied
						// and pasted at zero offset and the mode becomes COPY. After that, the
						// COPY branch moves the selection even if Ctrl is released.
						if((Control.ModifierKeys & Keys.Control) == 0 || _vSelectMode == DrawSelectionMode.COPY_DRAW_MODE)
						{
							int nSelCount = vDrawArea.DrawList.SelectionCount;
							for(int i = 0; i < nSelCount; i++)
								vDrawArea.DrawList.GetSelectedObject(i).Move(nDistX, nDistY);
						}
						else
						{
							// markierte Objekte NICHT an Ort verlassen.
							_vSelectMode = DrawSelectionMode.COPY_DRAW_MODE;
							vDrawArea.EditCopy();
							vDrawArea.EditPaste(0, 0);
						}
						
						vDrawArea.Cursor = Cursors.SizeAll;
						vDrawArea.SetDirty();
						vDrawArea.Refresh();
					}
					
					if(_vSelectMode == DrawSelectionMode.NET_DRAW_MODE)
					{
						
					vDrawArea.NetRectangle=DrawRectangle.GetNormalizedRectangle(_vStartPoint,_vLaSTpoint);
					vDrawArea.Refresh();
	
					}
					
				}
				// falls Selectmode Resize ist und vorher ein Resizehandle gefunden wurde
				if(_vSelectMode == DrawSelectionMode.RESIZE_DRAW_MODE)
				{
					// These events fire for any held button, not only the left one; COPY mode
					// raises no move event.
					if(vDrawArea != null && vDrawArea.DrawList != null && vDrawArea.DrawList.SelectionCount > 0)
						vDrawArea.OnDrawObjectResize(new DALDATOR.Core.EventArgs.DrawObjectResizeEventArgs(vDrawArea.DrawList.Selection));
				}
				// falls Selectmode moven ist und vorher ein Objekt Selecktiert wurde.
				if(_vSelectMode == DrawSelectionMode.COMMIT_DRAW_MODE)
				{
					if(vDrawArea != null && vDrawArea.DrawList != null && vDrawArea.DrawList.SelectionCount > 0)
						vDrawArea.OnDrawObjectMove(new DALDATOR.Core.EventArgs.DrawObjectMoveEventArgs(vDrawArea.DrawList.Selection));
				}
			}
		}

		public override void OnMouseUp(DrawAreaBase vDrawArea, MouseEventArgs e)
		{
			//falls netmodus
			if(_vSelectMode == DrawSelectionMode.NET_DRAW_MODE)
			{
			//auf control key prüfen falls Control key nicht gedrückt ist
				if((Control.ModifierKeys & Keys.Control) == 0)
				{
					vDrawArea.DrawList.SelectInRectangle(vDrawArea.NetRectangle);
				}
				else
				{
					vDrawArea.DrawList.SelectToRectangle(vDrawArea.NetRectangle);
				}
			
			vDrawArea.DrawNetRectangle = false;
			
			_vSelectMode = DrawSelectionMode.NO_DRAW_MODE;
			}
			
			//falls Resize modus
			if(_vResizedObject != null)
			{
				_vResizedObject.Normalize();
				_vResizedObject = null;
			}
		
			//das gleiche für moven
			if(_vMovedObject != null)
			{
				// A Ctrl-click with no drag is still in COMMIT mode and toggles the object's
				// selection; a Ctrl-drag has switched to COPY and leaves the selection as it is.
				if(_vSelectMode == DrawSelectionMode.COMMIT_DRAW_MODE)
				{
					if((Control.ModifierKeys & Keys.Control) != 0)
					{
						_vMovedObject.Selected = !_vMovedObject.Selected;
					}
				}

				_vMovedObject = null;
			}		
		
			// Base handling runs before the end events, which read the mode set by the gesture;
			// net mode was already reset above, so it raises none.
			base.OnMouseUp(vDrawArea,e);

			
			if(_vSelectMode == DrawSelectionMode.RESIZE_DRAW_MODE)
			{
				if(vDrawArea != null && vDrawArea.DrawList != null && vDrawArea.DrawList.SelectionCount > 0)
					vDrawArea.OnDrawObjectResizeEnd(new DALDATOR.Core.EventArgs.DrawObjectResizeEndEventArgs(vDrawArea.DrawList.Selection));
			}
			if(_vSelectMode == DrawSelectionMode.COMMIT_DRAW_MODE)
			{
				if(vDrawArea != null && vDrawArea.DrawList != null && vDrawArea.DrawList.SelectionCount > 0)
					vDrawArea.OnDrawObjectMoveEnd(new DALDATOR.Core.EventArgs.DrawObjectMoveEndEventArgs(vDrawArea.DrawList.Selection));
			}
			
			_vSelectMode = DrawSelectionMode.NO_DRAW_MODE;
			vDrawArea.Capture = false;
			vDrawArea.Refresh();

		}

		#endregion

	}
}
