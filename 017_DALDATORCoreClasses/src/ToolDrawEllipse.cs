/*
 * Draws ellipses with the rectangle tool's drag handling; only the cursor and the object created
 * on mouse down differ.
 */
using System.IO;
using System.Windows.Forms;

namespace DALDATOR.Core.Classes
{
  public class ToolDrawEllipse : ToolDrawRectangle
  {
    public ToolDrawEllipse() : base()
    {
      Cursor = new Cursor(new MemoryStream(DALDATOR.Properties.Resources.EllipseCursor));
    }

    public override void OnMouseDown(DrawAreaBase vDrawArea, MouseEventArgs e)
    {
       AddNewDrawObject(vDrawArea, vDrawArea.CreateDrawEllipse(e.X, e.Y, 1, 1));
    }
  }

}
