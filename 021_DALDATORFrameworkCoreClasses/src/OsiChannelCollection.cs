/*
 * Holds a list of channels kept in step with the child controls of an owner control. Through the
 * owner's ControlAdded and ControlRemoved events, each channel control that joins the owner is
 * listed and each one that leaves is dropped. In the other direction, the InsertItem, SetItem and
 * RemoveItem overrides add or remove the channel's control among the owner's children. The two
 * directions meet without looping: InsertItem skips an item already listed when appending, and
 * Remove of an unlisted item does nothing. Dispose disposes every listed channel and then detaches
 * from the owner.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace DALDATOR.Framework.Core.Classes
{
    [System.ComponentModel.TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
    [System.Diagnostics.DebuggerDisplay("{ToString}")]
    public partial class OsiChannelCollection : System.Collections.ObjectModel.Collection<DALDATOR.Framework.Core.INTERFACEs.IOsiChannel>, DALDATOR.Framework.Core.INTERFACEs.IOsiChannelCollection
    {
        private System.Windows.Forms.Control m_OsiControl;

        public override string ToString()
        {
            return string.Format("Count={0}", this.Count);
        }

        #region Membri di IDisposable

        //Note that this is not thread safe.  Another thread could start disposing the object
        //after the managed resources are disposed, but before the disposed flag is set to true.
        //If thread safety is necessary, it must be implemented by the client.

        public bool IsDisposed
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get { return _IsDisposed; }
        }

        /// <summary>
        /// Setting this detaches the handlers from the old owner before attaching them to the new
        /// one, so a control never receives the pair twice. Setting null only detaches.
        /// </summary>
        private System.Windows.Forms.Control _OsiControl
        {
            get { return m_OsiControl; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                System.Windows.Forms.ControlEventHandler __m_OsiControl_ControlRemovedEventHandler = this._OsiControl_ControlRemoved;
                System.Windows.Forms.ControlEventHandler __m_OsiControl_ControlAddedEventHandler = this._OsiControl_ControlAdded;
                if ((this.m_OsiControl != null))
                {
                    this.m_OsiControl.ControlRemoved -= __m_OsiControl_ControlRemovedEventHandler;
                    this.m_OsiControl.ControlAdded -= __m_OsiControl_ControlAddedEventHandler;
                }
                this.m_OsiControl = value;
                if ((this.m_OsiControl != null))
                {
                    this.m_OsiControl.ControlRemoved += __m_OsiControl_ControlRemovedEventHandler;
                    this.m_OsiControl.ControlAdded += __m_OsiControl_ControlAddedEventHandler;
                }
            }
        }

        public OsiChannelCollection(System.Windows.Forms.Control vOsiControl)
        {
            _OsiControl = vOsiControl;
        }

        protected virtual void Dispose(bool disposing)
        {
            // Check to see if Dispose has already been called.
            if (!this._IsDisposed)
            {
                // If this is a call to Dispose,
                // dispose all managed resources.
                if (disposing)
                {
                    // Dispose managed resources.
                    bool restart = true;
                    // Each channel is disposed and the foreach restarted, because disposing a
                    // channel can remove it from this list and modify it during enumeration. The
                    // loop ends only once an enumeration finds no item, so a channel that stays in
                    // the list after disposal is removed from it explicitly.
                    while (restart)
                    {
                        restart = false;
                        foreach (DALDATOR.Framework.Core.INTERFACEs.IOsiChannel ch in this)
                        {
                            ch.Dispose();
                            this.Remove(ch);
                            restart = true;
                            break;
                        }
                    }
                    this._OsiControl = null;
                }
            }
            // The flag is set even when disposing is false, so any later Dispose call does
            // nothing, including the channel disposal.
            _IsDisposed = true;
        }

        #endregion

        #region Membri di OsiChannelCollection

        public void Dispose()
        {
            this.Dispose(true);
            System.GC.SuppressFinalize(this);
        }

        public new void Add(DALDATOR.Framework.Core.INTERFACEs.IOsiChannel vOsiChannel)
        {
            base.Add(vOsiChannel);
        }

        public new void RemoveAt(int index)
        {
            base.RemoveAt(index);
        }

        public bool Remove(DALDATOR.Framework.Core.INTERFACEs.IOsiChannel osiChannel)
        {
            return base.Remove(osiChannel);
        }

        public void AddRange(DALDATOR.Framework.Core.INTERFACEs.IOsiChannel[] collection)
        {
            foreach (DALDATOR.Framework.Core.INTERFACEs.IOsiChannel ch in collection)
            {
                Add(ch);
            }
        }

        public int IndexOf(DALDATOR.Framework.Core.INTERFACEs.IOsiChannel osiChannel)
        {
            return base.IndexOf(osiChannel);
        }

        public bool Contains(DALDATOR.Framework.Core.INTERFACEs.IOsiChannel osiChannel)
        {
            return (base.IndexOf(osiChannel) > -1);
        }

        /// <summary>
        /// Empties the list one item at a time through Remove, so RemoveItem takes each channel
        /// control out of the owner. It removes the first item and calls itself until the list is
        /// empty, then lets the base clear. With three items, calls one to three each remove one
        /// item, and the third call, seeing Count 0, calls base.ClearItems. The recursion is as
        /// deep as the list is long, and every item must be an OsiChannel or the cast throws.
        /// </summary>
        protected override void ClearItems()
        {
            foreach (DALDATOR.Framework.Core.INTERFACEs.IOsiChannel osiChan in this)
            {
                OsiChannel c = (OsiChannel)osiChan;
                this.Remove(c);
                break;
            }

            if (Count == 0)
            {
                base.ClearItems();
            }
            else
            {
                this.ClearItems();
            }
        }

        public void Insert(int index, DALDATOR.Framework.Core.INTERFACEs.IOsiChannel osiChannel)
        {
            base.Insert(index, osiChannel);
        }

        /// <summary>
        /// Uses the same cast as OsiControl: it is null when there is no owner, and it throws if
        /// the owner does not implement IOsiControl.
        /// </summary>
        public DALDATOR.Framework.Core.INTERFACEs.IOsiControl Owner
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get { return (DALDATOR.Framework.Core.INTERFACEs.IOsiControl)this._OsiControl; }
        }

        /// <summary>
        /// Exposes the inner list publicly. Changes made through it bypass InsertItem, SetItem and
        /// RemoveItem, so the owner's children are not updated.
        /// </summary>
        public new virtual IList<DALDATOR.Framework.Core.INTERFACEs.IOsiChannel> Items
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get { return base.Items; }
        }

        public DALDATOR.Framework.Core.INTERFACEs.IOsiChannel get_Item(int index)
        {
            return this[index];
        }

        /// <summary>
        /// A channel control joining the owner has zoom turned off and is then appended. When the
        /// add came from AddControl, the item is already listed and InsertItem skips it. A child
        /// that implements IOsiChannel but is not an OsiChannel makes the cast throw.
        /// </summary>
        private void _OsiControl_ControlAdded(object sender, System.Windows.Forms.ControlEventArgs e)
        {
            if (!(e.Control is DALDATOR.Framework.Core.INTERFACEs.IOsiChannel))
                return;

            ((DALDATOR.Framework.Core.INTERFACEs.IOsiChannel)e.Control).SetZoomEnabled(false);
            Add((OsiChannel)(object)e.Control);
        }

        /// <summary>
        /// Replacing an item with itself keeps its control in the owner. A different old item has
        /// its control removed, and the new item's control is added only if it is not already
        /// within the owner.
        /// </summary>
        protected override void SetItem(int index, DALDATOR.Framework.Core.INTERFACEs.IOsiChannel item)
        {
            DALDATOR.Framework.Core.INTERFACEs.IOsiChannel oldItem = this[index];
            base.SetItem(index, item);
            if (!object.ReferenceEquals(oldItem, item))
                RemoveControl(oldItem);
            AddControl(item);
        }

        /// <summary>
        /// A duplicate is skipped only when it would be appended, as Add does with index equal to
        /// Count; Insert at an earlier index places a second copy. After insertion, the item's
        /// control joins the owner, which raises ControlAdded. That re-enters here through Add, and
        /// the duplicate check returns.
        /// </summary>
        protected override void InsertItem(int index, DALDATOR.Framework.Core.INTERFACEs.IOsiChannel item)
        {
            int i = IndexOf(item);
            if (i > -1 && index >= Count)
                return;

            base.InsertItem(index, item);
            AddControl(item);
        }

        /// <summary>
        /// Does nothing when the channel is not a Control, when there is no owner, or when
        /// Control.Contains already finds the channel within the owner.
        /// </summary>
        private void AddControl(DALDATOR.Framework.Core.INTERFACEs.IOsiChannel channel)
        {
            if (!(channel is System.Windows.Forms.Control))
                return;

            if (!(_OsiControl is System.Windows.Forms.Control))
                return;

            if (((System.Windows.Forms.Control)this._OsiControl).Contains((System.Windows.Forms.Control)channel))
                return;

            ((System.Windows.Forms.Control)this._OsiControl).Controls.Add((System.Windows.Forms.Control)channel);
        }

        public new int Count
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get { return base.Count; }
        }

        public DALDATOR.Framework.Core.INTERFACEs.IOsiControl OsiControl
        {
            [System.Diagnostics.DebuggerNonUserCode]
            get { return (DALDATOR.Framework.Core.INTERFACEs.IOsiControl)this._OsiControl; }
        }

        /// <summary>
        /// When RemoveItem has already taken the channel out, Remove returns false without calling
        /// RemoveItem again, which ends the round trip started by RemoveControl.
        /// </summary>
        private void _OsiControl_ControlRemoved(object sender, System.Windows.Forms.ControlEventArgs e)
        {
            if (!(e.Control is DALDATOR.Framework.Core.INTERFACEs.IOsiChannel))
                return;

            this.Remove((OsiChannel)(object)e.Control);
        }

        /// <summary>
        /// The item is read before the base removal because afterwards the index no longer points
        /// to it. Its control is then taken out of the owner.
        /// </summary>
        protected override void RemoveItem(int index)
        {
            DALDATOR.Framework.Core.INTERFACEs.IOsiChannel channel = this[index];
            base.RemoveItem(index);
            this.RemoveControl(channel);
        }

        private void RemoveControl(DALDATOR.Framework.Core.INTERFACEs.IOsiChannel channel)
        {
            if (!(channel is System.Windows.Forms.Control))
                return;

            if (!((System.Windows.Forms.Control)_OsiControl is System.Windows.Forms.Control))
                return;

            if (!_OsiControl.Contains((System.Windows.Forms.Control)channel))
                return;

            ((System.Windows.Forms.Control)_OsiControl).Controls.Remove((System.Windows.Forms.Control)channel);
        }

        #endregion
    }
}
