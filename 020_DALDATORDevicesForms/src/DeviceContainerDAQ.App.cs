/*
 * Lets the DAQ container accept dragged parameter data and refresh its parameter displays each
 * time the presented device or device collection raises DoEventsRaised. Setting PresentedObject
 * re-reads the presentation's device and collection into __dev and __devs, whose setters move the
 * DoEventsRaised subscription from the old object to the new one, and every raise runs DAQ. DAQ
 * walks the parameter sub-presentations and reads each parameter's property from its source object
 * unless its settings mark it for DAQ. Drag handlers are attached recursively to all child
 * controls as controls are added, and detached when a child is removed or disposed.
 */
using System;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using DALDATOR.Devices;
using DALDATOR.Devices.Forms.Interfaces;
using DALDATOR.Devices.Forms.Settings;
using Microsoft.VisualBasic.CompilerServices;



namespace DALDATOR.Devices.Forms
{
    /// <summary>
    /// Hostsystem für Quellobjekte mit Data Acquisition Funktion (DAQ)
    /// </summary>
    public partial class DeviceContainerDAQ : DeviceContainerHost
    {
        private void DeviceContainerDAQ_DragEnter(System.Object sender, System.Windows.Forms.DragEventArgs e)
        {
            // Only a single ParameterData or an array of them is accepted; any other payload shows
            // no drop effect.
            if (e.Data.GetDataPresent(typeof(ParameterData)) || e.Data.GetDataPresent(typeof(ParameterData[])))
            {
                e.Effect = DragDropEffects.Copy;
            }
            else
            {
                e.Effect = DragDropEffects.None;
            }
        }

        private void DeviceContainerDAQ_DragDrop(System.Object sender, System.Windows.Forms.DragEventArgs e)
        {
            if (e.Data.GetDataPresent(typeof(ParameterData)))
            {
                // The single payload is used as a ParameterHeader. A SelectedNumber of 0 is
                // replaced by the next number after the source object's current selection: with 3
                // selected parameters it becomes 4. The checked block makes an Int32 overflow
                // throw instead of wrapping.
                ParameterHeader h = (ParameterHeader)e.Data.GetData(typeof(ParameterData));
                if (h is object && h.SelectedNumber == 0)
                {
                    h.SelectedNumber = checked(h.SourceObject.SelectedParameters.Count + 1);
                }
            }
            else if (e.Data.GetDataPresent(typeof(ParameterData[])))
            {
                // An array payload is handed over as a whole to the presentation's
                // Helper_SelectParameters.
                ParameterData[] d = (ParameterData[])e.Data.GetData(typeof(ParameterData[]));
                Presentation.Helper_SelectParameters(d);
            }
        }

        private void DeviceContainerDAQ_ControlAdded(System.Object sender, System.Windows.Forms.ControlEventArgs e)
        {
            // Rescans the container's whole Controls tree, not only e.Control, so controls nested
            // into a child later also get drop support.
            ActivateChildsDragDrop(Controls);
        }

        /// <summary>
        /// Recursively sets AllowDrop on every descendant and wires the drag, ControlAdded and
        /// Disposed handlers to each one.
        /// </summary>
        internal void ActivateChildsDragDrop(Control.ControlCollection collec)
        {
            foreach (Control c in collec)
            {
                c.AllowDrop = true;
                AddHandlers(c);
                ActivateChildsDragDrop(c.Controls);
            }
        }

        private void DeviceContainerDAQ_ControlRemoved(System.Object sender, System.Windows.Forms.ControlEventArgs e)
        {
            // Only the removed control itself is unwired here; its descendants keep their
            // handlers.
            RemoveHandlers(e.Control);
        }

        private void DeviceParameterDisplay_Disposed(object sender, EventArgs e)
        {
            // Detaches the handlers from a child while it is being disposed.
            RemoveHandlers((Control)sender);
        }

        internal void AddHandlers(Control c)
        {
            // Removing first keeps handlers from being attached twice when a control is visited
            // again on a later ControlAdded rescan; removing a delegate that is not subscribed
            // does nothing.
            RemoveHandlers(c);
            c.DragEnter += DeviceContainerDAQ_DragEnter;
            c.DragDrop += DeviceContainerDAQ_DragDrop;
            c.ControlAdded += DeviceContainerDAQ_ControlAdded;
            c.Disposed += DeviceParameterDisplay_Disposed;
        }

        internal void RemoveHandlers(Control c)
        {
            c.DragEnter -= DeviceContainerDAQ_DragEnter;
            c.DragDrop -= DeviceContainerDAQ_DragDrop;
            c.ControlAdded -= DeviceContainerDAQ_ControlAdded;
            c.Disposed -= DeviceParameterDisplay_Disposed;
        }

        internal virtual Device __dev
        {
            get
            {
                return ___dev;
            }

            // Moves the DoEventsRaised subscription from the previous device to the new one under
            // the instance lock. A freshly created delegate still removes the earlier one, because
            // delegates compare equal by target and method.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var handler = new Device.DoEventsRaisedEventHandler(__dev__devs_DoEventsRaised);
                Device dev = ___dev;
                if (dev != null)
                {
                    dev.DoEventsRaised -= handler;
                }

                ___dev = value;
                dev = ___dev;
                if (dev != null)
                {
                    dev.DoEventsRaised += handler;
                }
            }
        }

        internal virtual DeviceCollection __devs
        {
            get
            {
                return ___devs;
            }

            // Same pattern as __dev, for the device collection's DoEventsRaised event.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var handler = new DeviceCollection.DoEventsRaisedEventHandler(__dev__devs_DoEventsRaised);
                DeviceCollection devs = ___devs;
                if (devs != null)
                {
                    devs.DoEventsRaised -= handler;
                }

                ___devs = value;
                devs = ___devs;
                if (devs != null)
                {
                    devs.DoEventsRaised += handler;
                }
            }
        }

        [DebuggerNonUserCode()]
        public override object PresentedObject
        {
            get
            {
                return base.PresentedObject;
            }
            set
            {
                // After the base stores the object, device and collection are re-read from the
                // presentation; either may be null, which just leaves that one unsubscribed.
                base.PresentedObject = RuntimeHelpers.GetObjectValue(value);
                if (Presentation is object)
                {
                    __dev = Presentation.PresentedDevice;
                    __devs = Presentation.PresentedDeviceCollection;
                }
            }
        }

        private void __dev__devs_DoEventsRaised(object sender, SourceObjectEventArgs e)
        {
            DAQ();
        }

        internal void DAQ()
        {
            // Skips all work when there is no presentation or it presents no object.
            if (!CanPresentParameters)
                return;

            // The loop uses break rather than continue, so the first entry failing a check also
            // skips every later entry.
            foreach (DeviceParameterPresentation p in Presentations)
            {
                // Rechecked on each pass so the loop stops as soon as the presentation is
                // disposed, discovering or loading from file.
                if (Presentation is null || Presentation.IsDisposed || Presentation.DiscoverPending || Presentation.LoadFromFileRunning)
                    break;

                Py py = p.PresentedSourceObject;
                if (py is null || p is null || p.ToolSettings is null)
                    break;

                DeviceParameterSettings settings = p.ToolSettings.To().ToDeviceParameterSettings;
                if (settings is null || p.PresentedParameterHeader is null)
                    break;

                ParameterData data = p.PresentedParameterHeader.ToParameterData;
                // Only parameters whose settings have DAQ switched off are read here, by short
                // name, into the presented property, with the Masked flag passed through.
                if (!settings.DAQ)
                {
                    py.ReadParameterProperty(((ParameterHeader)data).ShortName, p.PresentedParameterProperty, settings.Masked);
                }
            }
        }

        public override bool CanPresentParameters
        {
            [DebuggerNonUserCode]
            get
            {
                if (Presentation is null)
                    return false;
                else if (Presentation.PresentedObject is null)
                    return false;
                else
                    return true;
            }
        }

        /// <summary>
        /// Liste der aktuell angedockten Presentation-Objekt der selektierten Parameter
        /// </summary>
        [DebuggerNonUserCode()]
        public virtual DeviceParameterPresentation[] Presentations
        {
            get
            {
                // Collects from the presentation the DeviceParameterPresentation sub-presentations
                // belonging to this container.
                return Presentation.Helper_GetSubPresentations<DALDATOR.Devices.Forms.DeviceParameterPresentation>(this);
            }
        }

        /// <summary>
        /// Liste aller anzuzeigenden Parameter
        /// </summary>
        public override ParameterHeader[] PresentedParameters
        {
            [DebuggerNonUserCode()]
            get
            {
                // A device collection's selection takes precedence over the single source
                // object's; with neither present an empty array is returned.
                if (Presentation.PresentedDeviceCollection is object)
                    return Presentation.PresentedDeviceCollection.SelectedParameters.ToArray();

                if (Presentation.PresentedSourceObject is object)
                    return Presentation.PresentedSourceObject.SelectedParameters.ToArray();

                return new ParameterHeader[0];
            }
        }
    }
}
