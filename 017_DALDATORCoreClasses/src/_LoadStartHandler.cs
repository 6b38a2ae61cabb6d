/*
 * Delegate type for handlers receiving a sender and a plain System.EventArgs.
 */
using System;

namespace DALDATOR.Core.Classes
{
    public delegate void _LoadStartHandler(object sender, System.EventArgs e);
}
