/*
 * Abstract TabControl host that exposes a DevicePresentation, forwards its events and settings,
 * pushes its presented object down to every presentation tool inside the tab pages, and admits
 * only DeviceTabPageHost pages. The _presentation setter moves three event subscriptions between
 * presentations; the constructor attaches the presentation passed in and clears existing pages.
 * When the presentation raises SetVisible before startup is finished, the host captures its
 * top-level form, and the form's HandleCreated, Load or Shown event runs OnTopLevelControlReady,
 * which selects every tab from last to first, releases the form and marks startup as done.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;


namespace DALDATOR.Devices.Forms
{
    /// <summary>
    /// Basis-Host-Steuerelement für <see cref="DALDATOR.Devices.Device"/> und <see cref="DALDATOR.Devices.DeviceCollection"/> basierte Definitionen in Containern basierend auf Standard <see cref="System.Windows.Forms.TabControl"/> Definitionen
    /// </summary>
    [ToolboxItem(false)]
    [DebuggerDisplay("{ToString}")]
    [ToolboxBitmap(typeof(TabControl))]
    public abstract partial class DeviceTabControlHost : TabControl, DALDATOR.Devices.Forms.Interfaces.IDeviceDesignModeProperty, DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool, DALDATOR.Devices.Forms.Interfaces.IDevicePresentationToolSettings<DALDATOR.Devices.Forms.Settings.DevicePresentationSettings>
    {
        [DebuggerNonUserCode()]
        protected virtual Control get_ToControl()
        {
            return this;
        }

        bool DALDATOR.Devices.Forms.Interfaces.IDeviceDesignModeProperty.DesignMode
        {
            [DebuggerNonUserCode()]
            get
            {
                // Design mode is answered by the presentation's indexer, given this control's own
                // DesignMode flag.
                return Presentation[DesignMode];
            }
        }

        [DebuggerNonUserCode()]
        public virtual Settings.DevicePresentationSettings DiscoverSettings
        {
            get
            {
                // Same value as get_Settings, including null.
                return get_Settings();
            }
        }

        [DebuggerNonUserCode()]
        public virtual Settings.DevicePresentationSettings get_Settings()
        {
            // Returns null when there is no presentation or its ToolSettings is not a
            // DevicePresentationSettings.
            if (Presentation is null)
            {
                return null;
            }
            else if (Presentation.ToolSettings is not Settings.DevicePresentationSettings)
            {
                return null;
            }
            else
            {
                return Presentation.ToolSettings;
            }
        }

        public virtual void set_Settings(Settings.DevicePresentationSettings value)
        {
            if (Presentation is object)
            {
                // Assigning the same reference, or having no presentation, changes nothing and
                // raises no event.
                if (Presentation.ToolSettings != value)
                {
                    Presentation.ToolSettings = value;
                    RaisePresentationSettingsChanged();
                }
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual DevicePresentation Presentation
        {
            [DebuggerNonUserCode()]
            get
            {
                return _presentation;
            }

            set
            {
                // Reassigning the same presentation is ignored. On change the new presentation
                // raises its own PresentationChanged first, then the host raises its event, also
                // when set to null.
                if (_presentation != value)
                {
                    _presentation = value;
                    if (_presentation is object)
                    {
                        Presentation.RaisePresentationChanged();
                    }

                    RaisePresentationChanged();
                }
            }
        }

        internal virtual DevicePresentation _presentation
        {
            get
            {
                return __presentation;
            }

            // Detaches the three handlers from the previous presentation and attaches them to the
            // new one under the instance lock; newly created delegates still match the earlier
            // ones for removal.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                var raisingHandler = new DevicePresentation.__sourceobjectraisingEventEventHandler(_presentation__sourceobjectraisingEvent);
                var settingHandler = new DevicePresentation.ToolSettingChangedEventHandler(_presentation_ToolSettingChanged);
                var visibleHandler = new DevicePresentation.SetVisibleEventHandler(_presentation_SetVisible);
                DevicePresentation presentation = __presentation;
                if (presentation != null)
                {
                    presentation.__sourceobjectraisingEvent -= raisingHandler;
                    presentation.ToolSettingChanged -= settingHandler;
                    presentation.SetVisible -= visibleHandler;
                }

                __presentation = value;
                presentation = __presentation;
                if (presentation != null)
                {
                    presentation.__sourceobjectraisingEvent += raisingHandler;
                    presentation.ToolSettingChanged += settingHandler;
                    presentation.SetVisible += visibleHandler;
                }
            }
        }

        [DebuggerNonUserCode()]
        public virtual object PresentedObject
        {
            get
            {
                if (Presentation is object)
                {
                    return Presentation.PresentedObject;
                }
                else
                {
                    return default;
                }
            }

            set
            {
                if (Presentation is object)
                {
                    // On object this is a reference comparison. Only on a change is the object
                    // stored, PresentedObjectChanged raised, and the object pushed to every tool
                    // in the tab pages; without a presentation the value is dropped.
                    if (Presentation.PresentedObject != value)
                    {
                        Presentation.PresentedObject = RuntimeHelpers.GetObjectValue(value);
                        RaisePresentedObjectChanged();
                        UpdateTabPagesDeviceCollection();
                    }
                }
            }
        }

        protected virtual void UpdateTabPagesDeviceCollection()
        {
            // Walks every control of every tab page depth-first.
            foreach (TabPage tp in TabPages)
            {
                foreach (Control c in tp.Controls)
                    UpdateTabPagesDeviceCollection(c);
            }
        }

        internal void UpdateTabPagesDeviceCollection(Control c)
        {
            // Each IDevicePresentationTool gets the host's PresentedObject; recursion also
            // continues into a tool's own children, so nested tools get it too.
            if (c is DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool)
            {
                ((DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool)c).PresentedObject = RuntimeHelpers.GetObjectValue(PresentedObject);
            }

            UpdateTabPagesDeviceCollection(c.Controls);
        }

        internal void UpdateTabPagesDeviceCollection(Control.ControlCollection clist)
        {
            foreach (Control c in clist)
                UpdateTabPagesDeviceCollection(c);
        }

        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public new bool Visible
        {
            [DebuggerNonUserCode()]
            get
            {
                return base.Visible;
            }
            set
            {
                base.Visible = value;
            }
        }

        protected virtual void _presentation__sourceobjectraisingEvent(RaiseEventArgs e)
        {
            PresentationSourceObjectRaiseEvent?.Invoke(this, e);
        }

        public event DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentationSourceObjectRaiseEventEventHandler PresentationSourceObjectRaiseEvent;

        public virtual void RaisePresentationChanged()
        {
            PresentationChanged?.Invoke(this, EventArgs.Empty);
        }

        public event DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentationChangedEventHandler PresentationChanged;

        public virtual void RaisePresentedObjectChanged()
        {
            PresentedObjectChanged?.Invoke(this, EventArgs.Empty);
        }

        public event DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentedObjectChangedEventHandler PresentedObjectChanged;

        private void _presentation_ToolSettingChanged(object sender, Settings.DevicePresentationSettingChangedEventArgs e)
        {
            RaisePresentationSettingChanged(e);
        }

        public virtual void RaisePresentationSettingChanged(Settings.DevicePresentationSettingChangedEventArgs e)
        {
            PresentationSettingChanged?.Invoke(this, e);
        }

        public event DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentationSettingChangedEventHandler PresentationSettingChanged;

        public virtual void RaisePresentationSettingsChanged()
        {
            PresentationSettingsChanged?.Invoke(this, EventArgs.Empty);
        }

        public event DALDATOR.Devices.Forms.Interfaces.IDevicePresentationTool.PresentationSettingsChangedEventHandler PresentationSettingsChanged;

        public override string ToString()
        {
            // Used by DebuggerDisplay; shows only the control's Name.
            return string.Format("{0}", Name);
        }

        public DeviceTabControlHost(DevicePresentation presen)
        {
            HandleCreated += DeviceTabControl_HandleCreated;
            _done = false;
            // The presentation is parented to this host and its _eList cleared before assignment,
            // so the Presentation setter subscribes handlers and raises its change events during
            // construction.
            presen.Parent = this;
            presen._eList.Clear();
            Presentation = presen;
            this.RightToLeft = RightToLeft.No;
            Alignment = TabAlignment.Top;
            TabPages.Clear();
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            // Any plain TabPage added is removed and disposed at once; only DeviceTabPageHost
            // pages stay.
            if (e.Control is TabPage && e.Control is not DeviceTabPageHost)
            {
                TabPages.Remove((TabPage)e.Control);
                e.Control.Dispose();
            }
        }

        private void _presentation_SetVisible(ref string value, EventArgs e)
        {
            // Always answers with the string form of true. Until startup is done, the top-level
            // control is captured as a Form so its events can finish startup; the direct cast
            // throws if the top-level control is not a Form.
            value = Conversions.ToString(true);
            if (!_done)
            {
                _form = (Form)TopLevelControl;
            }
        }

        private void DeviceTabControl_HandleCreated(object sender, EventArgs e)
        {
        }


        /// <summary>
        /// Whichever of the three form events fires first finishes startup; clearing _form then
        /// detaches all three, so later ones do not run it again.
        /// </summary>
        private void _form_HandleCreated(object sender, EventArgs e)
        {
            OnTopLevelControlReady();
        }

        private void _form_Load(object sender, EventArgs e)
        {
            OnTopLevelControlReady();
        }

        private void _form_Shown(object sender, EventArgs e)
        {
            OnTopLevelControlReady();
        }

        internal void OnTopLevelControlReady()
        {
            // Only runs on the control's own thread; a call from another thread does nothing and
            // startup stays pending.
            if (!InvokeRequired)
            {
                int i;
                var loopTo = TabPages.Count - 1;
                // Selecting each tab from last down to first leaves the first tab selected: with 3
                // pages the order is 2, 1, 0.
                for (i = loopTo; i >= 0; i += -1)
                {
                    SelectedTab = TabPages[i];
                }

                // Clearing _form unsubscribes the form's events, and _done stops SetVisible from
                // capturing the form again.
                _form = null;
                _done = true;
            }
        }

        internal virtual Form _form
        {
            get
            {
                return __form;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                // Same subscription-moving pattern as _presentation, for the form's HandleCreated,
                // Load and Shown events.
                var handleCreatedHandler = new EventHandler(_form_HandleCreated);
                var loadHandler = new EventHandler(_form_Load);
                var shownHandler = new EventHandler(_form_Shown);
                Form form = __form;
                if (form != null)
                {
                    form.HandleCreated -= handleCreatedHandler;
                    form.Load -= loadHandler;
                    form.Shown -= shownHandler;
                }

                __form = value;
                form = __form;
                if (form != null)
                {
                    form.HandleCreated += handleCreatedHandler;
                    form.Load += loadHandler;
                    form.Shown += shownHandler;
                }
            }
        }
    }
}
