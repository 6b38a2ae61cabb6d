using System;

namespace DALDATOR.Core.Classes
{
	/// <summary>
	/// Holds a property value shared by the selected objects; Defined marks a value that the
	/// properties dialog applies to them.
	/// </summary>
	public class DrawListProperty
	{
		private object _value = null;

		private bool _vSupported = false;
		private bool _vDefined = false;
		private bool _ReadOnly = false;

		public DrawListProperty()
		{
		}

		public DrawListProperty(DrawListProperty vProperty)
		{
			Createinstance(vProperty.Supported, vProperty.Defined, vProperty.ReadOnly, vProperty.value);
		}

		public DrawListProperty(bool vSupported, bool vDefined, bool vReadOnly, object value)
		{
			Createinstance(vSupported, vDefined, vReadOnly, value);
		}

		private void Createinstance(bool vSupported, bool vDefined, bool vReadOnly, object value)
		{
			_vSupported = vSupported;
			// A property that is not supported can never be defined.
			_vDefined = vSupported & vDefined;
			_ReadOnly = vReadOnly;
			if(_vDefined) _value = value;
			else _value = null;
		}

		/// <summary>
		/// Takes the dialog's value: one equal to the value kept makes the property undefined, as
		/// there is nothing to apply; another one is kept as the new value.
		/// </summary>
		public void ReadValue(object value)
		{
			if(!_vSupported)
			{
				_vDefined = false;
				_value = null;
				return;
			}

			if(!_vDefined)
			{
				_value = null;
				return;
			}

			// Values are compared by their ToString text, so different types with equal text count
			// as equal.
			if(valueEqual(_value , value))
				_vDefined = false;
			else
				_value = value;
		}

		[System.Diagnostics.DebuggerNonUserCode()]
		public static bool valueEqual(object value1, object value2)
		{
			if(value1 == null && value2 == null) return true;

			if(value1 == null && value2 != null) return false;

			if(value1 != null && value2 == null) return false;

			return String.Equals(value1.ToString(), value2.ToString());
		}

		#region Public Properties

		public virtual object value
		{
			get{return _value;}
			set{ _value = value; }
		}

		public virtual bool Supported
		{
			get{return _vSupported;}
			set{ _vSupported = value; }
		}

		public virtual bool ReadOnly
		{
			get{
				// Unsupported properties are always reported read-only, whatever was set.
				if(!_vSupported) return true;
				return _ReadOnly;
			}

			set
			{ _ReadOnly = value; }
		}

		public virtual bool Defined
		{
			get{return _vDefined;}
			set{ _vDefined = value; }
		}


		public override string ToString()
		{
			string format = "value={0}; {1}";
			string sValue,sDefined;

			if(_value == null) sValue = "null";
			else  sValue = _value.ToString();

			if(!_vSupported) sDefined = "Not Supported";
			else
			{
				if (!_vDefined) sDefined = "Undefined";
				else sDefined = "Defined";
			}
			return string.Format(format,sValue,sDefined);
		}

		#endregion
	}

	/// <summary>
	/// Creates a defined property carrying a default value while keeping the Supported and ReadOnly
	/// flags of another property.
	/// </summary>
	public class DrawListPropertyDefault : DrawListProperty
	{
		public DrawListPropertyDefault(DrawListProperty vProperty, object value)
			: base (vProperty.Supported, true, vProperty.ReadOnly, value)
		{
		}
	}
}
