/*
 * Summarizes a selection of draw objects into one DrawListProperty each for color, width, text and
 * deinterlace, so an editor can show a single value when the whole selection agrees. The array
 * constructor walks every value of DrawSupportedProperties, reads that property from each object
 * through ctrGetvalue, folds the results into supported and defined flags with ctrHelp, and stores
 * the outcome through ctrSetCreatedProperty. A subclass can extend the set of properties by
 * overriding those three virtual methods. DrawListPropertiesDefault builds a second set whose
 * entries are wrapped with the DrawObject default values.
 */
using System;
using System.Collections;
using System.Drawing;

using DALDATOR.Core.INTERFACEs;

using DALDATOR.Core.Enums;

namespace DALDATOR.Core.Classes
{
    /// <summary>
    /// Holds the common list properties of a certain DrawObject, in which DrawObject is selected.  It
    /// handles the recalculating of new common drawlistproperties and the setting of these properties.
    /// </summary>
    public class DrawListProperties
    {
        #region Member Variables

        // Declare the 4 properties supported by drawobjects: color, width, text, and deinterlace.
        private     DrawListProperty    _vColorProperty;
        private     DrawListProperty    _vWidthProperty;
        private     DrawListProperty    _vTextProperty;
        private     DrawListProperty    _vDeInterlaceProperty;

        #endregion

        #region Constructor

        public DrawListProperties()
        {
            _vColorProperty         = new DrawListProperty();
            _vWidthProperty         = new DrawListProperty();
            _vTextProperty          = new DrawListProperty();
            _vDeInterlaceProperty   = new DrawListProperty();
        }
    
        /// <summary>
        /// A null or empty array leaves all four properties as the empty ones created just above.
        /// Every element must be a DrawObject and implement IReadOnly, because of the casts below.
        /// </summary>
        public DrawListProperties(IDrawObject[] vDrawObjects)
        {
            _vColorProperty         = new DrawListProperty();
            _vWidthProperty         = new DrawListProperty();
            _vTextProperty          = new DrawListProperty();
            _vDeInterlaceProperty   = new DrawListProperty();

            if (vDrawObjects == null)
                return;
            if (vDrawObjects.Length == 0)
                return;

            // Set the boolean defined/supported flags of every supported property, starting from the first drawobject.
            IEnumerator vEnumerator = ctrGetSupportedProperties().GetEnumerator();
            while (vEnumerator.MoveNext())
            {
                // Both flags start true and ctrHelp can only clear them, so a single disagreeing
                // or unsupporting object decides the outcome for the whole selection.
                int     vCurProperty        = (int) vEnumerator.Current;
                object  vStartValue         = null;
                bool    vIsSupported        = true;
                bool    vIsDefined          = true;
                DrawObject    vFirstDrawObject    = (DrawObject) vDrawObjects[0];

                // First,  take the first drawobject of selection.  compare it with every other remaining selected objects.
                // if value and flag not same set flag false in list
                // if not supported, set supported false in list
                vStartValue = ctrGetvalue(vCurProperty, vFirstDrawObject);

                // The loop includes the first object, which is compared with its own start value;
                // with colors red, red, blue the third object clears vIsDefined while vIsSupported
                // stays true.
                foreach (DrawObject vDrawObject in vDrawObjects)
                {
                    ctrHelp(vCurProperty, ctrGetvalue(vCurProperty, vDrawObject), vDrawObject.SupportedProperties, vStartValue, ref vIsSupported, ref vIsDefined);
                }

                // The start value is stored even when not all objects share it, and the read-only
                // flag is taken from the first object alone.
                ctrSetCreatedProperty(vCurProperty, new DrawListProperty(vIsSupported, vIsDefined, ((IReadOnly)vDrawObjects[0]).ReadOnly, vStartValue));
            }
        }

        #endregion

        #region Virtual Methodes

        /// <summary>
        /// Each returned value is later cast to int and used both as the switch key in the methods
        /// below and as a bit mask against an object's SupportedProperties.
        /// </summary>
        protected virtual Array ctrGetSupportedProperties()
        {
            return Enum.GetValues(typeof(DrawSupportedProperties));
        }

        /// <summary>
        /// Returns null for keys this class does not handle; an override can supply values for
        /// extra keys.
        /// </summary>
        protected virtual object ctrGetvalue(int vName, DrawObject vDrawobject)
        {
            switch (vName)
            {
                case (int) DrawSupportedProperties.Color:
                    return vDrawobject.Color;

                case (int) DrawSupportedProperties.Width:
                    return vDrawobject.Width;

                case (int) DrawSupportedProperties.Text:
                    return vDrawobject.Text;

                case (int) DrawSupportedProperties.DeInterlace:
                    return vDrawobject.DeInterlace;
            }
            return null;
        }

        /// <summary>
        /// Keys not listed here are ignored, so a subclass that adds properties must override this
        /// method as well to keep their results.
        /// </summary>
        protected virtual void ctrSetCreatedProperty(int vName, DrawListProperty vProperty)
        {
            switch (vName)
            {
                case (int) DrawSupportedProperties.Color:
                    _vColorProperty = vProperty;
                    break;
                case (int) DrawSupportedProperties.Width:
                    _vWidthProperty = vProperty;
                    break;
                case (int) DrawSupportedProperties.Text:
                    _vTextProperty = vProperty;
                    break;
                case (int) DrawSupportedProperties.DeInterlace:
                    _vDeInterlaceProperty = vProperty;
                    break;
            }
        }

        #endregion

        #region Helpers

        /// <summary>
        /// Clears vSupported when the object's SupportedProperties lacks any bit of the property's
        /// mask; for example mask 4 against supported 3 gives 0, not 4. Once vSupported is false,
        /// vDefinded is cleared for this and every later object, because an unsupported property
        /// has no common value.
        /// </summary>
        private void ctrHelp(int vCurProperty, object vCurValue, int vCurSupportedProperties, object vStartValue, ref bool vSupported, ref bool vDefinded)
        {
            if ((vCurSupportedProperties & vCurProperty) != vCurProperty)
                vSupported = false;

            if (vSupported)
            {
                if (!DrawListProperty.valueEqual(vCurValue, vStartValue))
                    vDefinded = false;
            }
            else
            {
                vDefinded = false;
            }
        }

        #endregion

        #region Properties

        public virtual DrawListProperty ColorProperty
        {
            get
            {
                return _vColorProperty;
            }
            set
            {
                _vColorProperty = value;
            }
        }

        public virtual DrawListProperty WidthProperty
        {
            get
            {
                return _vWidthProperty;
            }
            set
            {
                _vWidthProperty = value;
            }
        }

        public virtual DrawListProperty TextProperty
        {
            get
            {
                return _vTextProperty;
            }
            set
            {
                _vTextProperty = value;
            }
        }

        public virtual DrawListProperty DeInterlaceProperty
        {
            get
            {
                return _vDeInterlaceProperty;
            }
            set
            {
                _vDeInterlaceProperty = value;
            }
        }
        #endregion
    }

    /// <summary>
    /// Its base() call creates four empty properties that SetDefault replaces straight away.
    /// </summary>
    public class DrawListPropertiesDefault : DrawListProperties
    {
        public DrawListPropertiesDefault(DrawListProperties vCur) : base()
        {
            SetDefault(this, vCur);
        }

        public DrawListPropertiesDefault(DrawListProperties vDefaultProperties, DrawListProperties vCur) : base()
        {
            // Writes the defaults into vDefaultProperties and into this instance.
            SetDefault(vDefaultProperties, vCur);
            // This second call sees vCur with the Defined flags already set by the first call, so
            // the two targets are built from different flag states.
            SetDefault(this, vCur);
        }

        /// <summary>
        /// Replaces all four properties of vDefault with new objects built from vCur, then sets
        /// Defined on vCur's color, width and deinterlace entries. Text is built without a default
        /// value and its Defined flag in vCur is left unchanged.
        /// </summary>
        public static void SetDefault(DrawListProperties vDefault, DrawListProperties vCur )
        {
            vDefault.ColorProperty = new DrawListPropertyDefault(vCur.ColorProperty, DrawObject.DefaultColor);
            vDefault.WidthProperty = new DrawListPropertyDefault(vCur.WidthProperty, DrawObject.DefaultWidth);
            vDefault.TextProperty = new DrawListProperty(vCur.TextProperty);
            vDefault.DeInterlaceProperty = new DrawListPropertyDefault(vCur.DeInterlaceProperty, DrawObject.DefaultDeInterlace);

            // Set the Defines flag of some of the properties in the current DrawListProperties to indicate they're available
            vCur.ColorProperty.Defined = true;
            vCur.WidthProperty.Defined = true;
            vCur.DeInterlaceProperty.Defined = true;
        }
    }
}
