/*
 * Builds a File drop-down by clearing the items the base class put there and adding New, Open, the
 * recent-files list, a separator, then Save, Save As and Close, in that order.
 */
using System.Windows.Forms;

using DALDATOR.Core.INTERFACEs;

using ENUMs=DALDATOR.Core.Enums;

namespace DALDATOR.Core.Classes
{
    public class ToolCoreDrawingMenuItemFile : ToolMenuItemFile
    {
        public ToolCoreDrawingMenuItemFile(FileManager vFileManager) :
            base(vFileManager)
        {
            DropDownItems.Clear();
            DropDownItems.Add(ToolMenuItemFileNew);
            DropDownItems.Add(ToolMenuItemFileOpen);
            DropDownItems.Add(ToolMenuItemLastUsedFiles);
            DropDownItems.Add(new ToolStripSeparator());
            DropDownItems.Add(ToolMenuItemFileSave);
            DropDownItems.Add(ToolMenuItemFileSaveAs);
            DropDownItems.Add(ToolMenuItemFileClose);
        }
    }
}
