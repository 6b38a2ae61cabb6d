/*
 * Holds an ordered list of drawing objects in which index 0 is the topmost. Draw paints from the
 * end of the list toward index 0, and both Insert and MoveSelectionToFront place objects at index
 * 0. Selection state lives on each object, and the list counts, collects, deletes, reorders and
 * edits the selected ones through a properties dialog. Serialization writes a count and one full
 * type name per object, then lets each object write its own values; deserialization rebuilds the
 * objects by name and adds them with IsLoading set. Every added object gets a Number that is
 * unique among objects whose type has the same short name.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Reflection;
using System.Runtime.Serialization;
using System.Security.Permissions;
using System.Windows.Forms;

using DALDATOR.Core.Enums;
using DALDATOR.Core.INTERFACEs;

namespace DALDATOR.Core.Classes
{

/// <summary>
/// The base class for a list of DrawObjects stored on a list internally for drawing
/// </summary>
[Serializable]
public class DrawList : ISerializable, IDrawList
{
	#region constants and variables

	const string _ConstCountWord = "Count";
	const string _ConstTypeWord = "Type";
	#endregion

	#region ShowPropertiesDialog

	public virtual bool ShowPropertiesDialog(IWin32Window vParent)
	{
		if (SelectionCount<1) return false;
		PropertiesDialog propertiesDialog = new PropertiesDialog();
		try
		{
			// The dialog is filled from the current selection; the list changes only if the user
			// confirms with OK.
			propertiesDialog.Properties = GetProperties();
			if (propertiesDialog.ShowDialog(vParent)==DialogResult.OK)
			{
				ApplyProperties(propertiesDialog.Properties);
				return true;
			}
			return false;
		}
		finally
		{
			if (propertiesDialog!= null) propertiesDialog.Dispose();
		}
	}

	protected virtual DrawListProperties GetProperties()
	{
		return new DrawListProperties(Selection);
	}

	/// <summary>
	/// Only properties marked Defined are written, so fields left undefined in the dialog keep each
	/// object's own value. Color and width also become the shared LastUsed defaults, while text and
	/// DeInterlace do not.
	/// </summary>
	protected virtual void ApplyProperties(DrawListProperties vProperties)
	{
		foreach(DrawObject drawObject in _gList)
			if (drawObject.Selected)
			{
				if (vProperties.ColorProperty.Defined)
				{
					drawObject.Color = (Color)vProperties.ColorProperty.value;
					DrawObject.LastUsedColor = (Color)vProperties.ColorProperty.value;
				}

				if (vProperties.WidthProperty.Defined)
				{
					drawObject.Width = (int)vProperties.WidthProperty.value;
					DrawObject.LastUsedWidth = (int)vProperties.WidthProperty.value;
				}

				if (vProperties.TextProperty.Defined)
				{
					drawObject.Text = (string)vProperties.TextProperty.value;
				}

				if (vProperties.DeInterlaceProperty.Defined)
				{
					drawObject.DeInterlace = (DeInterlace)vProperties.DeInterlaceProperty.value;
				}
			}
	}

	#endregion

	#region ISerializable Members

	public event IDrawList._LoadFromStreamEventHandler _LoadFromStream = null;
	public event IDrawList._SaveToStreamEventHandler _SaveToStream = null;

	private SerializationInfo _Info = null;

	/// <summary>
	/// Stores info for the Info property and dispatches to OnLoadFromStream or OnSaveToStream by
	/// the command string. Any other string only stores the info. The reference is kept until
	/// disposeInfo runs during Dispose.
	/// </summary>
	void setInfo(SerializationInfo info, string cmd)
	{
		_Info = info;
		if (cmd=="loadfromstream") OnLoadFromStream(info);
		else if (cmd=="savetostream") OnSaveToStream(info);
	}

	void disposeInfo()
	{
		_Info = null;
	}

	protected internal virtual void OnSaveToStream(SerializationInfo info)
	{
		if (_SaveToStream!=null) _SaveToStream(this, info);
	}

	protected internal virtual void OnLoadFromStream(SerializationInfo info)
	{
		if (_LoadFromStream!=null) _LoadFromStream(this, info);
	}

	public virtual SerializationInfo Info
	{
		get
		{
			return _Info;
		}
	}

	ArrayList _gList = null;

	internal bool _vPasting;

	public DrawList()
	{
		_gList = new ArrayList();
		_vIsDisposed = false;
	}

	/// <summary>
	/// Order matters here: the LoadFromStream hook reads list-level values first, then objects are
	/// rebuilt from keys "Type0", "Type1" and so on. For example, a saved Count of 2 reads Type0
	/// and Type1. A name that createDrawObject cannot resolve gives null, and that entry is
	/// skipped.
	/// </summary>
	protected DrawList (SerializationInfo vInfo, StreamingContext vContext)
	{
		setInfo(vInfo, "loadfromstream");

		_gList = new ArrayList();

		_vIsDisposed = false;

		LoadFromStream(vInfo);

		int count = vInfo.GetInt32(_ConstCountWord);
		for(int i=0; i<count; i++)
		{
			string s = string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}{1}", _ConstTypeWord, i);
			s = vInfo.GetString(s);

			DrawObject o = createDrawObject(s);
			if (o!=null)
			{
				o.LoadFromStream(vInfo, i);
				try 
				{
					// With IsLoading set, OnDrawObjectAddedToGraphicList still assigns a Number
					// but skips SetDefaultText, so text read from the stream is kept. The finally
					// clears the flag even if Add throws.
					_IsLoading = true;
					Add(o);
				}
				finally 
				{
					_IsLoading = false;
				}
			}
		}
	}

	private bool _IsLoading = false;
	public virtual bool IsLoading
	{
		get
		{
			return _IsLoading;
		}
	}

	private bool _IsSaving = false;
	public virtual bool IsSaving
	{
		get
		{
			return _IsSaving;
		}
	}

	/// <summary>
	/// Resolves the name only in the executing assembly, so types from other assemblies yield null
	/// unless this is overridden. A type that is not a DrawObject fails at the cast.
	/// </summary>
	protected virtual DrawObject createDrawObject(string fullTypename)
	{
		return (DrawObject)Assembly.GetExecutingAssembly().CreateInstance(fullTypename);
	}

    [SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
	public virtual void GetObjectData (SerializationInfo vInfo, StreamingContext vContext)
	{
		try 
		{
			// IsSaving stays true for the whole save, including each object's SaveToStream, and
			// the finally resets it even on failure.
			_IsSaving = true;
			setInfo(vInfo, "savetostream");
			SaveToStream(vInfo);

			// Keys follow list order, so the constructor's Add calls rebuild the same stacking
			// order.
			vInfo.AddValue(_ConstCountWord, _gList.Count);
			int i=0;
			foreach (DrawObject o in _gList)
			{
				string s = string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}{1}", _ConstTypeWord, i);
				vInfo.AddValue(s, o.GetType().FullName);
				o.SaveToStream(vInfo, i);
				i++;
			}
		}
		finally 
		{
			_IsSaving = false;
		}
	}
	#endregion

	public virtual void LoadFromStream(SerializationInfo vInfo)
	{
	}

	public virtual void SaveToStream(SerializationInfo vInfo)
	{
	}

	public virtual void Draw(Graphics g)
	{ 
		// antiquated Z-buffer method
 		int count = _gList.Count;
		// Walking from the last index down to 0 paints index 0 last, so it appears on top. Each
		// selected object gets its handles right after itself.
		for (int idx = count-1; idx>=0; idx--)
		{
			DrawObject o = (DrawObject)_gList[idx];
			o.Draw(g);
			if (o.Selected)
			{
				o.DrawHandles(g);
			}
		}
	}

	public virtual bool DeleteAll()
		{
			// Reports whether anything was there to delete. Every object is disposed before the
			// list is cleared.
			bool ret = _gList.Count>0;
			for (int i = _gList.Count, j=0; j<i; j++)
			{
                ((DrawObject)_gList[j]).Dispose();
            }
            ReIndex();
			_gList.Clear();

			return ret;
		}

	public virtual int Count
		{
		[System.Diagnostics.DebuggerNonUserCode]
		get
			{
				return _gList.Count;
			}
		}

	public virtual IDrawObject this[int index]
		{
			[System.Diagnostics.DebuggerNonUserCode]
			get
			{
				// An out-of-range index returns null instead of throwing.
				if (index<0 || index>=_gList.Count) return null;
				return (DrawObject)_gList[index];
			}
		}

	/// <summary>
	/// Get the count of all the selected objects in the graphic list
	/// </summary>
	public virtual int SelectionCount
		{
		[System.Diagnostics.DebuggerNonUserCode]
		get
			{
				int ret = 0;
				foreach (DrawObject o in _gList)
					if (o.Selected) ret++;
				return ret;
			}
		}

	/// <summary>
	/// Get all the selected objects in the graphic list
	/// </summary>
	public virtual IDrawObject[] Selection
		{
			[System.Diagnostics.DebuggerNonUserCode]
			get
			{
				int idx = 0;
				IDrawObject[] ret=null;
				// Starts as an empty array and grows by one per selected object, so no selection
				// gives an empty array, never null.
				Array.Resize<IDrawObject>(ref ret, 0);
				foreach (IDrawObject o in _gList)
					if (o.Selected)
					{
						Array.Resize<IDrawObject>(ref ret, idx + 1);
						ret[idx] = o;
						idx++;
					}
				return ret;
			}
		}


	public static DrawObject[] ToDrawObjectArray(IDrawObject[] vDrawObjectArray)
	{
		IDrawObject[] arr = vDrawObjectArray;
		// A null input gives an empty array. Any element that is not a DrawObject throws at the
		// cast.
		if (arr==null) return new DrawObject[] {};
		DrawObject[] _gList=null;
		Array.Resize<DrawObject>(ref _gList, arr.Length);
	
		for (int i = 0; i <= arr.Length - 1; i++)
		{
			_gList[i] = (DrawObject)arr[i];
		}
		return _gList;
	}

	/// <summary>
	/// Gets all the drawobjects in the list as an array
	/// </summary>
	public virtual IDrawObject[] Items
	{
			[System.Diagnostics.DebuggerNonUserCode]
			get
			{
				// we need to invert the order, since later added items should be topmost and thus later enumerated
				int idx = 0;
				// The result is the internal list reversed, which is the order Draw paints in. For
				// example, [A,B,C] becomes [C,B,A].
				int cnt = Count;
				IDrawObject[] ret = null;
				Array.Resize<IDrawObject>(ref ret, cnt);
				for (int i = cnt - 1; i >= 0; i--)
				{
					ret[idx] = (IDrawObject)_gList[i];
					idx++;
				}
				return ret;
			}
		}

	public virtual IDrawObject GetSelectedObject(int index)
		{
			// The index counts only selected objects, in list order. If fewer are selected than
			// the index requires, the result is null.
			int idx = -1;
			foreach(IDrawObject o in _gList)
				if (o.Selected)
				{
					idx++;
					if (idx==index)
						{
							return o;
						}
				}

			return null;
		}

	public virtual void Add(IDrawObject vDrawObject)
		{
			// Appending puts the object at the bottom of the stacking order, since index 0 is
			// drawn last.
			_gList.Add(vDrawObject);
            OnDrawObjectAddedToGraphicList(vDrawObject);
		}

	public virtual void Insert(IDrawObject vDrawObject)
	{
		_gList.Insert(0, vDrawObject);
            OnDrawObjectAddedToGraphicList(vDrawObject);
		ReIndex();
	}

	public void SelectInRectangle(System.Drawing.Rectangle vRectangle)
		{
		// Replaces the selection, whereas SelectToRectangle only extends it.
		UnselectAll();
		foreach (DrawObject obj in _gList)
			if (obj.IntersectsWith(vRectangle)) 
				obj.Selected = true;
    }

	public void SelectToRectangle(System.Drawing.Rectangle vRectangle)
	{
		foreach (DrawObject obj in _gList)
			if (obj.IntersectsWith(vRectangle)) 
				obj.Selected = true;
	}

	public void UnselectAll()
		{
			foreach (DrawObject obj in _gList)
				obj.Selected = false;
		}

	public bool SelectAll()
		{
			// True only if at least one object changed from unselected to selected.
			bool result = false;
			foreach (DrawObject obj in _gList)
				if (obj.Selected!=true)
				{
					obj.Selected = true;
					result = true;
				}

			return result;
		}

	public void SelectObjects(IDrawObject[] vDrawObjectArray)
	{
		// A null array throws here.
		foreach(IDrawObject obj in vDrawObjectArray) obj.Selected = true;
	}

	public virtual bool DeleteSelection()
		{
		bool retVal = false;
		int i = _gList.Count;
		// Walking backwards keeps RemoveAt(n) from shifting indices not yet visited. Each object
		// is disposed and passed to the Remove hook before it leaves the list.
		for (int n = i-1; n>= 0; n--)
		{
			if (((DrawObject)_gList[n]).Selected)
			{
				((DrawObject)_gList[n]).Dispose();
				Remove((DrawObject)_gList[n]);
				RemoveAt(n);
				retVal = true;
			}
		}

		if (retVal) ReIndex();
		return retVal;
	}

	protected virtual void Remove(DrawObject drawObject)
	{
	}

	protected virtual void RemoveAt(int index)
	{
		_gList.RemoveAt(index);
	}

	public bool MoveSelectionToFront()
		{
		int count, i;
		// create a new ArrayList
		ArrayList tempList = new ArrayList();
		// get the count
		count = _gList.Count;
		// loop and remove all the selected items in the ArrayList
		// add them to the tempList
		for (i=count-1; i>=0; i--)
		{
			// Scanning from the end collects selected objects in reverse list order, so inserting
			// them at 0 one by one restores their relative order. For example, [A,B*,C,D*] gives
			// temp [D,B], then [D,A,C], and finally [B,D,A,C].
			if (((DrawObject)_gList[i]).Selected)
			{
				tempList.Add(_gList[i]);
				_gList.RemoveAt(i);
			}
		}

		// get the tempList count
		count = tempList.Count;
		// loop and insert what's in the tempList, backwards
		for (i=0; i<count; i++)
		{
			_gList.Insert(0, tempList[i]);
		}

		ReIndex();

		// True when at least one object moved.
		return count>0;
		}

	public bool MoveSelectionToBack()
		{
	
		int count, i;
		ArrayList tempList = new ArrayList();
		count = _gList.Count;
		for (i=count-1; i>=0; i--)
		{
			if (((DrawObject)_gList[i]).Selected)
			{
				tempList.Add(_gList[i]);
				_gList.RemoveAt(i);
			}
		}

		count = tempList.Count;
		// Appending temp from its end keeps the original relative order. For example, [A,B*,C,D*]
		// gives temp [D,B], and the result is [A,C,B,D].
		for (i=count-1; i>=0; i--)
		{
			_gList.Add(tempList[i]);
		}

		ReIndex();

		return count>0;
		}

	protected void OnDrawObjectAddedToGraphicList(IDrawObject vDrawObject)
	{
		// The object is already in the list at this point. A paste into a list that held nothing
		// else therefore starts at 1.
		if (_vPasting && _gList.Count<=1)
			vDrawObject.Number = 1;
		else
			vDrawObject.Number = GetNextAvailableNumber(vDrawObject);
			
		ReIndex();

		// During loading the text stays as read from the stream.
		if (IsLoading) return;
		vDrawObject.SetDefaultText();
	}

	private void ReIndex()
	{
	}

	protected virtual bool ContainsNumber(Type vType, int vNumber)
	{
		for (int i=_gList.Count-1; i>=0; i--)
		{
			// Types are matched by short Name, so same-named types in different namespaces share
			// one numbering.
			if (((DrawObject)_gList[i]).GetType().Name==vType.Name)
			if (((DrawObject)_gList[i]).Number == vNumber) return true;
		}
		return false;
	}

	/// <summary>
	/// Count includes the new object, so numbers 1..count are tried and the first one no object of
	/// that type holds is used. For example, lines numbered 1 and 3 plus a new line give 2. The new
	/// object's previous Number also counts as taken, and if every candidate is taken the result is
	/// -1.
	/// </summary>
	protected virtual int GetNextAvailableNumber(IDrawObject vDrawObject)
	{
		int count = GetDrawObjectCount(vDrawObject.GetType());
		for (int i=1; i<=count; i++)
		{
			if (!ContainsNumber(vDrawObject.GetType(), i)) return i;
		}
		return -1;
	}

	/// <summary>
	/// The position is in Items, which is reversed, not in the internal list. With [A,B,C],
	/// IndexOf(A) is 2. Matching is by reference.
	/// </summary>
	public virtual int IndexOf(IDrawObject vDrawObject)
	{
		IDrawObject[] items = Items;
		for (int i=0; i<=items.Length-1; i++)
		{
			if (items[i]== vDrawObject) return i;
		}
		return -1;
	}


	/// <summary>
	/// Get the number of points drawn onto the DrawArea
	/// </summary>
	/// <returns>The number of points currently drawn onto the DrawArea</returns>
	public virtual int GetDrawPointCount()
		{
			return GetDrawObjectCount(typeof(DrawPoint));
		}

	/// <summary>
	/// Get the number of lines drawn onto the DrawArea
	/// </summary>
	/// <returns>The number of lines currently drawn onto the DrawArea</returns>
	public virtual int GetDrawLineCount()
		{
			return GetDrawObjectCount(typeof(DrawLine));
		}

	/// <summary>
	/// Get the number of rectangles drawn onto the DrawArea
	/// </summary>
	/// <returns>The number of rectangles currently drawn onto the DrawArea</returns>
	public virtual int GetDrawRectangleCount()
		{
			return GetDrawObjectCount(typeof(DrawRectangle));
		}

	/// <summary>
	/// Get the number of ellipses drawn onto the DrawArea
	/// </summary>
	/// <returns>The number of ellipses currently drawn onto the DrawArea</returns>
	public virtual int GetDrawEllipseCount()
		{
			return GetDrawObjectCount(typeof(DrawEllipse));
		}

	/// <summary>
	/// Get the number of polygons drawn onto the DrawArea
	/// </summary>
	/// <returns>The number of polygons currently drawn onto the DrawArea</returns>
	public virtual int GetDrawPolygonCount()
		{
			return GetDrawObjectCount(typeof(DrawPolygon));
		}

	/// <summary>
	/// Matches by exact short type Name, so subclasses are not counted under their base type's
	/// name.
	/// </summary>
	private int GetDrawObjectCount(Type vType)
	{
		int count = 0;

		string typeName = vType.Name;
		// count down to preserve top-preference
		for (int i=_gList.Count-1; i>=0; i--)
		{
			string s = ((DrawObject)_gList[i]).GetType().Name;
			if (typeName==s) count++;
		}
		return count;
	}

	#region IDisposableEx Members

	private bool _vIsDisposed;
	public bool IsDisposed
	{
		get
		{
			return _vIsDisposed;
		}
	}

	protected virtual void Dispose(bool disposing)
	{
		// When disposing, every contained object is disposed too. The flag is set even if this was
		// already disposed.
		if (!_vIsDisposed)
		{
			if (disposing)
			{
				DeleteAll();
				disposeInfo();
			}
		}
		_vIsDisposed = true;
	}

	public void Dispose()
	{
	    Dispose(true);
		System.GC.SuppressFinalize(this);
	}

	#endregion

    public override string ToString()
    {
        return base.ToString() + string.Format(" Count={0}; Selection={1}", Count, SelectionCount);
    }
}

}
