/*
 * Ties a drawing area to a file manager: the area listens for the manager's new, close, load and
 * save events and answers them by clearing its drawing, reading a draw list from a binary stream,
 * or writing the current one out. Loading swaps the deserialized list in for the old one, raises
 * deleted, created and loaded notifications, and wraps failures in ExFileOpenException. Saving
 * serializes the list, marks the manager's data clean, records the file name, and wraps failures
 * in ExFileSaveException. IsFileLoading and IsFileSaving are true only while those operations run.
 */
namespace DALDATOR.Core.Classes
{
	using System;
    using System.Windows.Forms;

    public class DALDATORDrawAreaFile : DALDATOR.Core.Classes.DrawAreaBase,
		DALDATOR.Core.INTERFACEs.IDrawAreaFile
	{
		/// <summary>
		/// Raised by LoadFromFilecore once the new list is installed, carrying its items and the
		/// serialization arguments.
		/// </summary>
		public event DALDATOR.Core.INTERFACEs.IDrawAreaFile._DrawObjectLoadedFromStreamEventHandler _DrawObjectLoadedFromStream;
		public event DALDATOR.Core.INTERFACEs.IDrawAreaFile._DrawObjectSavedToStreamEventHandler _DrawObjectSavedToStream;
		/// <summary>
		/// Raised at the start of LoadFromFile, before the file is opened.
		/// </summary>
		public event _LoadStartHandler _LoadStart;
		/// <summary>
		/// Raised on both success and failure; the FileOpenEventArgs flag tells which.
		/// </summary>
		public event _LoadEndHandler _LoadEnd;

		#region OnEvents

		/// <summary>
		/// Each On method raises its event only when a handler is attached, so an unsubscribed
		/// event costs nothing.
		/// </summary>
		protected internal virtual void OnDrawObjectSavedToStream(DALDATOR.Core.EventArgs.DrawObjectSaveEventArgs e)
		{
			if (_DrawObjectSavedToStream != null)
				_DrawObjectSavedToStream(this, e);
		}
		protected internal virtual void OnDrawObjectLoadedFromStream(DALDATOR.Core.EventArgs.DrawObjectLoadEventArgs e)
		{
			if (_DrawObjectLoadedFromStream != null)
				_DrawObjectLoadedFromStream(this, e);
		}
		protected internal virtual void OnLoadStart(System.EventArgs e)
		{
			if (_LoadStart != null)
				_LoadStart(this, e);
		}
		protected internal virtual void OnLoadEnd(DALDATOR.Core.EventArgs.FileOpenEventArgs e)
		{
			if (_LoadEnd != null)
				_LoadEnd(this, e);
		}

        #endregion			

        /// <summary>
        /// Returns false both when no manager is attached and when NewFile gives any result other
        /// than Ok; vCheckChanges is passed through unchanged.
        /// </summary>
        public virtual bool EditFileNew(bool vCheckChanges)
        {
            if (FileManager == null)
                return false;

            if (FileManager.NewFile(this, vCheckChanges) == DALDATOR.Core.Enums.FileRequestResult.Ok)
                return true;

            return false;
        }
		
        #region Private vars

        private DALDATOR.Core.INTERFACEs.IFileManager _vFileManager;

        /// <summary>
        /// Set for the span of LoadFromFile and reset in its finally block, even when loading
        /// throws.
        /// </summary>
        private bool _IsFileLoading = false;
        private bool _IsFileSaving = false;

        #endregion

        #region SetFileManager functions

        #region Events

        /// <summary>
        /// A new file and a closed file both leave the area with an emptied drawing.
        /// </summary>
        private void _vFileManager_FileNew(object sender, System.EventArgs e)
        {
            EditDeleteAll();
        }

        private void _vFileManager_FileClose(object sender, System.EventArgs e)
        {
            EditDeleteAll();
        }

        /// <summary>
        /// EditDeleteAll runs before loading, so what it removed stays removed if loading fails;
        /// the finally repaints either way, while exceptions from LoadFromFile still reach the
        /// manager.
        /// </summary>
        private void _vFileManager_FileLoad(object sender, DALDATOR.Core.EventArgs.FileCancelEventArgs e)
        {
            try
            {
                EditDeleteAll();
                LoadFromFile(e.FullFilename);
            }
            finally
            {
                invokeRefresh();
            }
        }

        /// <summary>
        /// Marshals Refresh onto the UI thread: from another thread it calls itself again through
        /// Invoke, which then takes the else branch. Exceptions go to Basics.HandleException, so a
        /// failed repaint in the load handler's finally cannot replace the load's own exception.
        /// </summary>
        private void invokeRefresh()
        {
            try
            {
                if (InvokeRequired)
                {
                    Invoke(new System.Threading.ThreadStart(invokeRefresh));
                }
                else
                {
                    Refresh();
                }
            }
            catch (System.Exception ex)
            {
                Basics.HandleException(this, ex);
            }
        }
        /// <summary>
        /// On failure _LoadEnd is raised with false before rethrowing; an ExFileOpenException
        /// passes through unchanged, so it is not wrapped twice.
        /// </summary>
        public bool LoadFromFile(string vFullFilename)
        {
            try
            {
                _IsFileLoading = true;
                OnLoadStart(System.EventArgs.Empty);
                using (System.IO.Stream SerializationStream = new System.IO.FileStream(vFullFilename, System.IO.FileMode.Open, System.IO.FileAccess.Read))
                {
                    // DrawFileBinder refuses any type outside its allow list before the formatter
                    // creates an instance of it.
                    System.Runtime.Serialization.IFormatter Formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter { Binder = new DrawFileBinder() };
                    DALDATOR.Core.EventArgs.FileSerializationEventArgs e = new DALDATOR.Core.EventArgs.FileSerializationEventArgs(Formatter, SerializationStream, vFullFilename);
                    LoadFromFilecore(e);
                    e = null;
                }
                // Runs only after deserialization succeeded and the stream is closed, announcing
                // every item of the newly loaded list.
                OnDrawObjectCreatedHandler(new DALDATOR.Core.EventArgs.DrawObjectCreatedEventArgs(DrawList.Items));
                OnLoadEnd(new DALDATOR.Core.EventArgs.FileOpenEventArgs(vFullFilename, true));
                return true;
            }
            catch (System.Exception ex)
            {
                OnLoadEnd(new DALDATOR.Core.EventArgs.FileOpenEventArgs(vFullFilename, false));
                if (ex is DALDATOR.Core.Classes.ExFileOpenException)
                    throw ex;
                throw new ExFileOpenException("Open file failed " + vFullFilename, ex);
            }
            finally
            {
                _IsFileLoading = false;
            }
        }

		private void LoadFromFilecore(DALDATOR.Core.EventArgs.FileSerializationEventArgs e)
		{
            // The old list is kept so it can be announced as deleted and disposed only after the
            // new list is installed.
            DrawList vDL =(DrawList) DrawList;
            DrawList = (DrawList)e.Formatter.Deserialize(e.SerializationStream);

			// Pixel arrays are built for the new objects before any notification, so handlers see
			// a ready list.
			CreateDrawObjectsPixelArrays();
			if (vDL.Count > 0)
			{
				OnDrawObjectDeleted(new DALDATOR.Core.EventArgs.DrawObjectDeletedEventArgs(vDL.Items));
			}
			if (vDL!=null) 
				vDL.Dispose();
			vDL=null;
			OnDrawObjectLoadedFromStream(new DALDATOR.Core.EventArgs.DrawObjectLoadEventArgs(DrawList.Items,e));
		}

		private void _vFileManager_FileSave(object sender, DALDATOR.Core.EventArgs.FileCancelEventArgs e)
		{
			SaveFile(e.FullFilename);
		}

        /// <summary>
        /// Creates the file when missing, because FileMode.Truncate fails on a file that does not
        /// exist; truncating then drops older, longer content.
        /// </summary>
        public bool SaveFile(string fullFilename)
        {
            try
            {
                _IsFileSaving = true;

                if (!System.IO.File.Exists(fullFilename))
                    using (System.IO.StreamWriter sw = new System.IO.StreamWriter(fullFilename))
                    {

                    }

                using (System.IO.Stream SerializationStream = new System.IO.FileStream(fullFilename, System.IO.FileMode.Truncate, System.IO.FileAccess.Write))
                {
                    System.Runtime.Serialization.IFormatter Formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
                    DALDATOR.Core.EventArgs.FileSerializationEventArgs e = new DALDATOR.Core.EventArgs.FileSerializationEventArgs(Formatter, SerializationStream, fullFilename);
                    SaveFilecore(e);

                    // Reached only after serialization succeeded, so a failed save leaves the
                    // dirty flag and the old file name as they were.
                    FileManager.FileManagerData.SetDirty(false);
                    FileManager.FileManagerData.SetFullFileName(fullFilename);
                    e = null;
                }

                return true;
            }
            catch (System.Exception ex)
            {
                if (ex is DALDATOR.Core.Classes.ExFileSaveException)
                    throw ex;
                throw new ExFileSaveException("Save file failed " + fullFilename, ex);
            }
            finally
            {
                _IsFileSaving = false;
            }
        }

        /// <summary>
        /// Writes the whole draw list as one object graph, then clears the selection before raising
        /// _DrawObjectSavedToStream.
        /// </summary>
        private void SaveFilecore(DALDATOR.Core.EventArgs.FileSerializationEventArgs e)
        {
            e.Formatter.Serialize(e.SerializationStream, DrawList);

            EditUnselectAll();
            OnDrawObjectSavedToStream(new DALDATOR.Core.EventArgs.DrawObjectSaveEventArgs(DrawList.Items,e));
        }

		#endregion

		#region Public Properties

		public virtual DALDATOR.Core.INTERFACEs.IFileManager FileManager
		{
			[System.Diagnostics.DebuggerNonUserCode]
			get { return _vFileManager; }
		}
		public virtual bool IsFileLoading
		{
			[System.Diagnostics.DebuggerNonUserCode]
			get { return _IsFileLoading; }
		}
		public virtual bool IsFileSaving
		{
			[System.Diagnostics.DebuggerNonUserCode]
			get { return _IsFileSaving; }
		}

		#endregion
		#endregion

		#region START
		/// <summary>
		/// The area owns this default manager; Dispose and SetFileManager both dispose the manager
		/// they hold.
		/// </summary>
		public DALDATORDrawAreaFile()
			: base()
		{
			SetFileManager(new DALDATOR.Core.Classes.FileManager());	
		}
		public DALDATORDrawAreaFile(DALDATOR.Core.INTERFACEs.IFileManager vFileManager)
			: base()
		{
			SetFileManager(vFileManager);
		}

		/// <summary>
		/// The IsDisposed check makes a repeated Dispose return early without touching the manager
		/// again.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (IsDisposed)
				return;

			if (FileManager!=null)
				FileManager.Dispose();
			base.Dispose(disposing);
		}

		public virtual void SetToolMenuItemFile(DALDATOR.Core.INTERFACEs.IFileManager vFileManager)
		{
			SetFileManager(vFileManager);
		}

		/// <summary>
		/// Passing the current manager again does nothing, so handlers are never attached twice.
		/// Otherwise all four handlers are removed from the current manager, which is then
		/// disposed. Passing null leaves no manager, so EditFileNew returns false and SetDirty
		/// stops after the base call.
		/// </summary>
		public virtual void SetFileManager(DALDATOR.Core.INTERFACEs.IFileManager vFileManager)
		{
			if (vFileManager!=FileManager)
			{
				if (FileManager!=null)
				{
					FileManager._FileSave -= new DALDATOR.Core.INTERFACEs.IFileManager._FileSaveEventHandler(_vFileManager_FileSave);
					FileManager._FileLoad -= new DALDATOR.Core.INTERFACEs.IFileManager._FileLoadEventHandler(_vFileManager_FileLoad);
					FileManager._FileClose -= new DALDATOR.Core.INTERFACEs.IFileManager._FileCloseEventHandler(_vFileManager_FileClose);
					FileManager._FileNew -= new DALDATOR.Core.INTERFACEs.IFileManager._FileNewEventHandler(_vFileManager_FileNew);
					FileManager.Dispose();
					_vFileManager = null;
				}

				if (vFileManager!=null)
				{
					_vFileManager = vFileManager;

					_vFileManager._FileSave += new DALDATOR.Core.INTERFACEs.IFileManager._FileSaveEventHandler(_vFileManager_FileSave);
					_vFileManager._FileLoad += new DALDATOR.Core.INTERFACEs.IFileManager._FileLoadEventHandler(_vFileManager_FileLoad);
					_vFileManager._FileClose += new DALDATOR.Core.INTERFACEs.IFileManager._FileCloseEventHandler(_vFileManager_FileClose);
					_vFileManager._FileNew += new DALDATOR.Core.INTERFACEs.IFileManager._FileNewEventHandler(_vFileManager_FileNew);
				}
			}	
		}
		#endregion

		#region Overrides

		/// <summary>
		/// Base dirty handling always runs; the manager's flag is set only when the area is
		/// editable, a manager exists and that manager is not raising an event, so changes made
		/// while it raises one do not mark the file modified.
		/// </summary>
		public override void SetDirty()
		{
			base.SetDirty();
			if (ReadOnly)
				return;
			if (FileManager == null)
				return;
			if (FileManager.RaisingEvent)
				return;

			this.FileManager.FileManagerData.SetDirty(true);
		}

		#endregion

		#region Private

		#region Handle exceptions

		/// <summary>
		/// Lets an ExFileOpenException through and wraps any other exception together with the file
		/// name.
		/// </summary>
		void HandleLoadException(System.Exception ex, DALDATOR.Core.EventArgs.FileSerializationEventArgs e)
		{
			if (ex is DALDATOR.Core.Classes.ExFileOpenException)
				throw ex;
			throw new ExFileOpenException("Save file failed " + e.FileName, ex);
		}
		/// <summary>
		/// Lets an ExFileSaveException through and wraps any other exception together with the file
		/// name.
		/// </summary>
		void HandleSaveException(System.Exception ex, DALDATOR.Core.EventArgs.FileSerializationEventArgs e)
		{
			if (ex is DALDATOR.Core.Classes.ExFileSaveException)
				throw ex;
			throw new ExFileSaveException("Save file failed " + e.FileName, ex);
		}
		#endregion

		/// <summary>
		/// Admits only the types SaveFile writes: the draw list, or a list derived from it, and the
		/// System.Drawing values its shapes store. Any other type in the file is refused before it
		/// is created.
		/// </summary>
		private sealed class DrawFileBinder : System.Runtime.Serialization.SerializationBinder
		{
			/// <summary>
			/// Resolves the name without throwing; a type that cannot be resolved fails the same
			/// way as a refused one. DrawList subclasses pass through IsAssignableFrom, while the
			/// four drawing structs must match exactly.
			/// </summary>
			public override Type BindToType(string assemblyName, string typeName)
			{
				Type type = Type.GetType(typeName + ", " + assemblyName, false);
				if (type != null && (typeof(DrawList).IsAssignableFrom(type) || type == typeof(System.Drawing.Point) || type == typeof(System.Drawing.PointF)
					|| type == typeof(System.Drawing.Size) || type == typeof(System.Drawing.Rectangle)))
					return type;
				throw new System.Runtime.Serialization.SerializationException("Type not allowed in a drawing file: " + typeName);
			}
		}

		#endregion

	}
}
