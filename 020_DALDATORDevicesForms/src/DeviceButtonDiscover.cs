namespace DALDATOR.Devices.Forms
{
    /// <summary>
    /// Button zum Starten der Erkennung
    /// </summary>
    public abstract partial class DeviceButtonDiscover : DeviceButton<DALDATOR.Devices.Forms.Settings.DevicePresentationSettings>
    {
        /// <summary>
        /// Neue Instanz für einen Button für die Steuerung des Devices-Objekts erstellen
        /// </summary>
        /// <param name="task">Wahl des Tasks für das angedockte Automation-Objekt</param>
        /// <param name="img">Bild</param>
        public DeviceButtonDiscover(DeviceButtonDiscoverTask task, System.Drawing.Bitmap img) { ctr_2(task, img); }

        /// <summary>
        /// Neue Instanz für einen Button für die Steuerung des Devices-Objekts erstellen
        /// </summary>
        /// <param name="py">Überlagert das Automation-Objekt</param>
        /// <param name="task">Wahl des Tasks für das angedockte Automation-Objekt</param>
        /// <param name="img">Bild</param>
        public DeviceButtonDiscover(Py py, DeviceButtonDiscoverTask task, System.Drawing.Bitmap img) : base(py)
        {
            // Both constructors share ctr_2 so the task and image are stored the same way whether
            // or not a Py overlays the automation object.
            ctr_2(task, img);
        }

        /// <summary>
        /// Wird automatisch aufgerufen, wenn die Instanz erstellt wird.
        /// </summary>
        /// <param name="task">Wahl des Tasks für das angedockte Automation-Objekt</param>
        /// <param name="img">Bild</param>
        protected virtual void ctr_2(DeviceButtonDiscoverTask task, System.Drawing.Bitmap img)
        {
            _task = task;
            Image = img;
        }

        /// <summary>
        /// Does nothing while no presentation is attached; a task value other than Cancel, Run or
        /// Skip is also ignored.
        /// </summary>
        protected override void RunFunction(DALDATOR.Devices.Forms.Settings.DevicePresentationSettings settings)
        {
            if (Presentation is object)
            {
                if (_task == DeviceButtonDiscoverTask.Cancel)
                {
                    Presentation.DiscoverCancel();
                }
                else if (_task == DeviceButtonDiscoverTask.Run)
                {
                    // Run starts discovery asynchronously and returns at once, while Cancel and
                    // Skip act on the discovery already running.
                    Presentation.DiscoverAsync();
                }
                else if (_task == DeviceButtonDiscoverTask.Skip)
                {
                    Presentation.DiscoverSkip();
                }
            }
        }

        protected override bool IsEnabled
        {
            get
            {
                // The button is enabled only when a presentation exists and the visibility flag
                // matching its own task is set; any other task value yields false.
                return Presentation is object ? _task == DeviceButtonDiscoverTask.Cancel ? Presentation.IsVisibleForDiscoverCancel : _task == DeviceButtonDiscoverTask.Run ? Presentation.IsVisibleForDiscoverRun : _task == DeviceButtonDiscoverTask.Skip ? Presentation.IsVisibleForDiscoverSkip : false : false;
            }
        }
    }
}
