/*
 * Keeps a flat list of channels, rebuilt from another channel collection whenever a child control
 * is added to or removed from that collection's owner control. The constructor stores the source
 * collection and subscribes to its owner's ControlAdded and ControlRemoved events. Each event
 * clears this list and refills it with two channels taken from the owner, followed by every
 * channel of the source. Because the base is built with no owner, items listed here are never
 * moved into any control's children. The list stays empty until the first such event arrives.
 */
namespace DALDATOR.Framework.Core.Classes
{
    public class OsiChannelAllCollection : OsiChannelCollection
    {
        private System.Windows.Forms.Control m_OsiControl_ctrl;
        private DALDATOR.Framework.Core.INTERFACEs.IOsiChannelCollection m_OsiChannels;

        /// <summary>
        /// Handlers are detached from the previous control before the new one is stored, so at most
        /// one pair of handlers is ever attached. The Synchronized attribute locks on this instance
        /// while the swap runs.
        /// </summary>
        private System.Windows.Forms.Control _OsiControl_ctrl
        {
            get { return m_OsiControl_ctrl; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.Windows.Forms.ControlEventHandler __m_OsiControl_ctrl_ControlAddedEventHandler = this._OsiControl_ControlAdded;
                System.Windows.Forms.ControlEventHandler __m_OsiControl_ctrl_ControlRemovedEventHandler = this._OsiControl_ControlRemoved;
                if ((this.m_OsiControl_ctrl != null))
                {
                    this.m_OsiControl_ctrl.ControlAdded -= __m_OsiControl_ctrl_ControlAddedEventHandler;
                    this.m_OsiControl_ctrl.ControlRemoved -= __m_OsiControl_ctrl_ControlRemovedEventHandler;
                }
                this.m_OsiControl_ctrl = value;
                if ((this.m_OsiControl_ctrl != null))
                {
                    this.m_OsiControl_ctrl.ControlAdded += __m_OsiControl_ctrl_ControlAddedEventHandler;
                    this.m_OsiControl_ctrl.ControlRemoved += __m_OsiControl_ctrl_ControlRemovedEventHandler;
                }
            }
        }

        private DALDATOR.Framework.Core.INTERFACEs.IOsiChannelCollection _OsiChannels
        {
            get { return m_OsiChannels; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set { m_OsiChannels = value; }
        }

        public OsiChannelAllCollection(DALDATOR.Framework.Core.INTERFACEs.IOsiChannelCollection osiChannels)
            : base(null)
        {
            this._OsiChannels = osiChannels;
            // A null owner leaves no events hooked. An owner that is not a Control makes this cast
            // throw.
            this._OsiControl_ctrl = (System.Windows.Forms.Control)osiChannels.OsiControl;
        }

        protected override void Dispose(bool disposing)
        {
            if (this.IsDisposed)
                return;

            // Handlers are detached and the list emptied before the base disposal, so no rebuild
            // runs and the base disposes none of the channels the control owns.
            this._OsiControl_ctrl = null;
            this._OsiChannels = null;
            this.Clear();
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

        private void SetStateUniqueChannels()
        {
            this.Clear();
            DALDATOR.Framework.Core.INTERFACEs.IOsiControl c = (DALDATOR.Framework.Core.INTERFACEs.IOsiControl)_OsiControl_ctrl;

            // Add skips a channel that is already listed when appending. So if either of these two
            // channels is also in the source, it appears only once, at this earlier position.
            this.Add(c.get_SameScalingChannel((DALDATOR.Framework.Core.Enums.UniqueState)(-1)));
            this.Add(c.get_SameScalingChannel(DALDATOR.Framework.Core.Enums.UniqueState.Unique));

            foreach (DALDATOR.Framework.Core.INTERFACEs.IOsiChannel ch in _OsiChannels)
            {
                this.Add(ch);
            }
        }
    }
}
