/*
 * Declares a point-based drawing object that adds nothing to DrawPoint.
 */
using System;

using DALDATOR.Core.Helper;

namespace DALDATOR.Core.Classes
{
	[Serializable]
	public class DrawLabel : DrawPoint
	{
		public DrawLabel() { }
	}
}
