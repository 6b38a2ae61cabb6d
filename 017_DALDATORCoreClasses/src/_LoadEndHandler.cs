/*
 * Delegate type for handlers receiving a sender and a FileOpenEventArgs.
 */
using DALDATOR.Core.EventArgs;

namespace DALDATOR.Core.Classes
{
    public delegate void _LoadEndHandler(object sender, FileOpenEventArgs e);
}
