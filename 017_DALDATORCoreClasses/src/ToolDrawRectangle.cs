/*
 * Draws rectangles. Mouse down adds a 1-by-1 object at the click point, and each left-button drag
 * moves handle 5 of DrawList[0] to the cursor, raises the resize event and repaints.
 */
using System.IO;
using System.Drawing;
using System.Windows.Forms;
using DALDATOR.Core.EventArgs;

namespace DALDATOR.Core.Classes
{
  public class ToolDrawRectangle : ToolDrawObject
  {
    public ToolDrawRectangle() : base()
    {
      Cursor = new Cursor(new MemoryStream(DALDATOR.Properties.Resources.RectangleCursor));
    }

    public override void OnMouseDown(DrawAreaBase vDrawArea, MouseEventArgs e)
    {
      AddNewDrawObject(vDrawArea, vDrawArea.CreateDrawRectangle(e.X, e.Y, 1, 1));
    }

    public override void OnMouseMove(DrawAreaBase vDrawArea, MouseEventArgs e)
    {
      vDrawArea.Cursor = Cursor;
      if(e.Button == MouseButtons.Left)
      {
        Point tmpPoint = new Point(e.X, e.Y);
        // nur Resize des Objekts eintragen...
        vDrawArea.DrawList[0].MoveHandleTo(tmpPoint, 5);
        RaisDrawObjectResize(vDrawArea);
        vDrawArea.Refresh();
      }
    }
  }
}
