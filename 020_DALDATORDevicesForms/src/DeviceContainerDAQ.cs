/*
 * Builds the DAQ container, wires drag-and-drop and child add/remove handling on the container
 * itself, and rebuilds its parameter displays when parameter selection numbering changes. The
 * parameterless and Py-only constructors default the element template to a DeviceParameterLabel,
 * while ctr substitutes a DeviceParameterDisplay if the template is still null. Child rebuilding
 * depends on InsertControlMode.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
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
    [ToolboxItem(false)]
    [DebuggerDisplay("{ToString}")]
    [ToolboxBitmap(typeof(Panel))]
    public partial class DeviceContainerDAQ : DeviceContainerHost
    {
        [DebuggerNonUserCode]
        public DeviceContainerDAQ() : this(default(Py)) { }

        [DebuggerNonUserCode]
        public DeviceContainerDAQ(Py py) : this(py, new DeviceParameterLabel()) { }

        [DebuggerNonUserCode]
        public DeviceContainerDAQ(DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool elementtemplate) : this(default(Py), elementtemplate) { }

        [DebuggerNonUserCode]
        public DeviceContainerDAQ(Py py, DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool elementtemplate) : base(py, elementtemplate)
        {
            // Covers the container itself; child controls are wired later through the ControlAdded
            // handler.
            DragEnter += DeviceContainerDAQ_DragEnter;
            DragDrop += DeviceContainerDAQ_DragDrop;
            ControlAdded += DeviceContainerDAQ_ControlAdded;
            ControlRemoved += DeviceContainerDAQ_ControlRemoved;
        }

        protected override void ctr()
        {
            base.ctr();
            if (DeviceParameterElementTemplate is null)
            {
                DeviceParameterElementTemplate = new DeviceParameterDisplay();
            }
        }

        protected override void _presentation_SourceObjectRaisingEvent_handler(RaiseEventArgs e)
        {
            // The base handling runs first; of all event names only
            // SelectedParameterNumberChangedEvent is handled here.
            base._presentation_SourceObjectRaisingEvent_handler(e);
            switch (e.EventName)
            {
                case Enums.EventName.SelectedParameterNumberChangedEvent:
                    {
                        if (Presentation.DeselectParametersRunning)
                        {
                            // While parameters are being deselected all children are disposed and
                            // none are added.
                            DisposeChildren();
                            break;
                        }
                        else if (Presentation.SelectParametersRunning)
                        {
                            // During selection children are built only once progress reaches its
                            // maximum, or when the event reports selection not running: at 40 of
                            // 100 nothing happens, at 100 of 100 AddChildren runs.
                            var args = (SelectedParameterNumberChangedEventArgs)e.e;
                            // Während das Selektierungsmodul läuft, wird kein Steuerungslogik ausgeführt
                            // den Vorgang beschleunigt!
                            if (args.SelectParametersRunning && args.SelectParametersProgress.ProgressValue != args.SelectParametersProgress.ProgressMaximum)
                            {
                                break;
                            }
                        }

                        AddChildren();
                        break;
                    }
            }
        }

        protected override void AddChildren()
        {
            // Dock modes refresh the existing children; only Grid mode uses the base
            // insertion logic.
            switch (InsertControlMode)
            {
                case DeviceContainerHostInsertControlMode.DockVertical:
                case DeviceContainerHostInsertControlMode.DockHorizontal:
                    {
                        UpdateChildren();
                        break;
                    }

                // Any other mode leaves the children as they are.
                case DeviceContainerHostInsertControlMode.Grid:
                    {
                        base.AddChildren();
                        break;
                    }
            }
        }
    }
}
