/*
 * Turns key presses from the owning form into commands on one drawing area: Delete removes the
 * selection, Ctrl with an arrow moves it, Ctrl+A, C and V select all, copy and paste, and Ctrl+P,
 * R and E switch the active tool to point, rectangle and ellipse. The area reference is held until
 * Dispose clears it.
 */
using System.Windows.Forms;

using ENUMs=DALDATOR.Core.Enums;

namespace DALDATOR.Core.Classes
{
    /// <summary>
    /// Handles keyboard commands of a drawing area and redirect them...
    /// </summary>
    public class ToolKeyboardDraw : ToolKeyboardBase
    {
        private         DrawAreaBase    _vDrawArea;

        public ToolKeyboardDraw(Form vOwner, DrawAreaBase vDrawArea) :
            base(vOwner)
        {
            _vDrawArea = vDrawArea;
        }

        /// <summary>
        /// Ignores keys once the area is gone, disposed or has no window handle, since every
        /// command below acts on that control.
        /// </summary>
        protected override void HandleKeyDownEvent(KeyEventArgs e)
        {
            if (_vDrawArea == null)
                return;

            if (_vDrawArea.IsDisposed)
                return;
            if (!_vDrawArea.IsHandleCreated)
                return;

            // KeyData includes the modifier keys, so a case matches only that exact combination;
            // Ctrl+Shift+Right, for instance, hits no case.
            switch (e.KeyData)
            {
                case Keys.Delete:
                    EditDeleteSelectionCommand();

                    break;
                case Keys.Right   | Keys.Control:
                    _vDrawArea.EditMoveSelectionRight();

                    break;
                case Keys.Left    | Keys.Control:
                    _vDrawArea.EditMoveSelectionLeft();

                    break;
                case Keys.Up      | Keys.Control:
                    _vDrawArea.EditMoveSelectionUp();

                    break;
                case Keys.Down    | Keys.Control:
                    _vDrawArea.EditMoveSelectionDown();

                    break;

                case Keys.A        | Keys.Control:
                    _vDrawArea.EditSelectAll();

                    break;
                case Keys.C        | Keys.Control:
                    _vDrawArea.EditCopy();

                    break;
                case Keys.V        | Keys.Control:
                    _vDrawArea.EditPaste();

                    break;
                case Keys.B | Keys.Control:
                    break;
                case Keys.D | Keys.Control:
                    break;
                case Keys.P        | Keys.Control:
                    _vDrawArea.ActiveTool = ENUMs.DrawToolType.Point;

                    break;
                case Keys.Q | Keys.Control:
                    break;
                case Keys.R        | Keys.Control:
                    _vDrawArea.ActiveTool = ENUMs.DrawToolType.Rectangle;

                    break;
                case Keys.E        | Keys.Control:
                    _vDrawArea.ActiveTool = ENUMs.DrawToolType.Ellipse;

                    break;
            }
        }

        /// <summary>
        /// Virtual so a subclass can change what Delete does without re-implementing the key
        /// switch.
        /// </summary>
        protected virtual void EditDeleteSelectionCommand()
        {
            _vDrawArea.EditDeleteSelection();
        }

        public DrawAreaBase DrawArea()
        {
            return _vDrawArea;
        }

        /// <summary>
        /// Clearing the reference makes any later key event stop at the null check in
        /// HandleKeyDownEvent.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (IsDisposed)
                return;

            _vDrawArea = null;

            base.Dispose(disposing);
        }
    }
}
