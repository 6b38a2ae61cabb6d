/*
 * Keeps a filtered list of the channels of another collection whose Unique value equals the state
 * given at construction. The owner control of that collection is watched under two types: as
 * IOsiControl for its _UniqueChanged event, and as Control for ControlAdded and ControlRemoved.
 * Any of these three events clears this list and refills it in the source's order. The base is
 * given no owner, so listing a channel here never moves its control, and the list stays empty
 * until the first event.
 */
using System;
using System.Windows.Forms;

using DALDATOR.Framework.Core;
using DALDATOR.Framework.Core.EventArgs;
using DALDATOR.Framework.Core.Enums;
using DALDATOR.Framework.Core.INTERFACEs;

namespace DALDATOR.Framework.Core.Classes
{
    public partial class OsiChannelUniqueCollection : OsiChannelCollection
    {
        private DALDATOR.Framework.Core.INTERFACEs.IOsiControl m_OsiControl;
        private System.Windows.Forms.Control m_OsiControlc;
        private DALDATOR.Framework.Core.INTERFACEs.IOsiChannelCollection m_OsiChannels;

        public DALDATOR.Framework.Core.Enums.UniqueState Unique
        {
            [System.Diagnostics.DebuggerNonUserCode()]
            get
            {
                return _Unique;
            }
        }

        /// <summary>
        /// Swaps the _UniqueChanged subscription, detaching from the old control first so that at
        /// most one handler is attached.
        /// </summary>
        private DALDATOR.Framework.Core.INTERFACEs.IOsiControl _OsiControl
        {
            get { return m_OsiControl; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                  DALDATOR.Framework.Core.INTERFACEs.IOsiControl._UniqueChangedEventHandler __m_OsiControl__UniqueChangedEventHandler = this._OsiControl__UniqueChanged;
              if ((this.m_OsiControl != null))
              {
                  this.m_OsiControl._UniqueChanged -= __m_OsiControl__UniqueChangedEventHandler;
              }
              this.m_OsiControl = value;
              if ((this.m_OsiControl != null))
              {
                  this.m_OsiControl._UniqueChanged += __m_OsiControl__UniqueChangedEventHandler;
              }
            }
        }

        private System.Windows.Forms.Control _OsiControlc
        {
            get { return m_OsiControlc; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set {
                System.Windows.Forms.ControlEventHandler __m_OsiControlc_ControlRemovedEventHandler = this._OsiControl_ControlRemoved;
            System.Windows.Forms.ControlEventHandler __m_OsiControlc_ControlAddedEventHandler = this._OsiControl_ControlAdded;
            if ((this.m_OsiControlc != null))
            {
                this.m_OsiControlc.ControlRemoved -= __m_OsiControlc_ControlRemovedEventHandler;
                this.m_OsiControlc.ControlAdded -= __m_OsiControlc_ControlAddedEventHandler;
            }
            this.m_OsiControlc = value;
            if ((this.m_OsiControlc != null))
            {
                this.m_OsiControlc.ControlRemoved += __m_OsiControlc_ControlRemovedEventHandler;
                this.m_OsiControlc.ControlAdded += __m_OsiControlc_ControlAddedEventHandler;
            }
            }
        }

        private DALDATOR.Framework.Core.INTERFACEs.IOsiChannelCollection _OsiChannels
        {
            get { return m_OsiChannels; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { m_OsiChannels = value; }
        }

        public OsiChannelUniqueCollection(DALDATOR.Framework.Core.INTERFACEs.IOsiChannelCollection osiChannels, DALDATOR.Framework.Core.Enums.UniqueState unique)
            : base(null)
        {
            this._OsiChannels = osiChannels;
            this._Unique = unique;
            this._OsiControl = osiChannels.OsiControl;
            // Both fields hold the same owner, so it must be a Control as well as an IOsiControl,
            // or this cast throws.
            this._OsiControlc = (System.Windows.Forms.Control)this._OsiControl;
        }

        /// <summary>
        /// Events are detached first so that no rebuild runs during disposal. The list is not
        /// cleared, so the base then disposes every channel still listed, and those are channels of
        /// the source collection.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (this.IsDisposed)
                return;

            this._OsiControl = null;
            this._OsiControlc = null;
            this._OsiChannels = null;
            base.Dispose(disposing);
        }

        private void _OsiControl_ControlAdded(object sender, System.Windows.Forms.ControlEventArgs e)
        {
            this.SetStateUniqueChannels();
        }

        private void _OsiControl_ControlRemoved(object sender, System.Windows.Forms.ControlEventArgs e)
        {
            this.SetStateUniqueChannels();
        }

        private void _OsiControl__UniqueChanged(object sender, DALDATOR.Framework.Core.EventArgs.OsiChannelEventArgs e)
        {
            this.SetStateUniqueChannels();
        }

        /// <summary>
        /// With source channels A, B and C where only A and C match, the list becomes A then C.
        /// Because the list is cleared first, each rebuild reflects only the current Unique values.
        /// </summary>
        private void SetStateUniqueChannels()
        {
            this.Clear();
            foreach (DALDATOR.Framework.Core.INTERFACEs.IOsiChannel ch in _OsiChannels)
            {
                if (ch.Unique == _Unique)
                {
                    Add(ch);
                }
            }
        }
    }
}
