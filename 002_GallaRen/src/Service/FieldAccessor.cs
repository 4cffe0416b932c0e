using System;
using System.Reflection;

namespace GallaRen.Service
{
    public abstract class FieldAccessor
    {
        public object m_inner;
        protected ServiceVersion m_version;

        protected FieldAccessor(ServiceVersion version)
        {
            m_version = version;
        }

        /// <summary>
        /// Gets the specified field's value
        /// </summary>
        /// <param name="fieldName">The name of the field</param>
        /// <returns>The field's value</returns>
        /// <exception cref="FieldNotPresentException">Thrown if the specified field is missing</exception>
        public object getFieldValue(string fieldName)
        {
            FieldInfo fieldInfo = m_inner.GetType().GetField(fieldName);
            if (fieldInfo == null)
            {
                throw new FieldNotPresentException();
            }
            return fieldInfo.GetValue(m_inner);
        }

        public string getFieldValueString(string fieldName)
        {
            return (string)getFieldValue(fieldName);
        }

        public long getFieldValueLong(string fieldName)
        {
            return (long)getFieldValue(fieldName);
        }

        public DateTime getFieldValueDateTime(string fieldName)
        {
            return (DateTime)getFieldValue(fieldName);
        }


        public abstract void setFieldValue(string fieldName, object _value, bool omitIfPossible);

        public void setFieldValue(string fieldName, object _value)
        {
            setFieldValue(fieldName, _value, false);
        }

        public void setFieldValueString(string fieldName, string _value, bool omitIfPossible)
        {
            setFieldValue(fieldName, _value, omitIfPossible);
        }

        public void setFieldValueLong(string fieldName, long _value)
        {
            setFieldValue(fieldName, _value, false);
        }

        public void setFieldValueBool(string fieldName, bool _value)
        {
            setFieldValue(fieldName, _value, false);
        }

        public void setFieldValueDateTime(string fieldName, DateTime _value)
        {
            setFieldValue(fieldName, _value, false);
        }
    }
}

namespace GallaRen.OxoServiceWrapper
{
    public class OxoFieldAccessor : Service.FieldAccessor
    {
        public OxoFieldAccessor(OxoServiceVersion version)
            : base(version)
        {
        }

        /// <summary>
        /// Sets the specified field's value
        /// If omitIfPossible is set AND the wrapper is configured for an oxoservice API
        /// version later than version 1, this method sets the specified field NOT present
        /// so that it will be omitted from SOAP requests
        /// Otherwise it sets the specified field's value
        /// </summary>
        /// <param name="fieldName">The name of the field</param>
        /// <param name="_value">The new value of the field</param>
        /// <param name="omitIfPossible">Wether to set field value to null if API version permits it</param>
        /// <exception cref="FieldNotPresentException">Thrown if the specified field is missing</exception>
        public override void setFieldValue(string fieldName, object _value, bool omitIfPossible)
        {
            FieldInfo fieldInfo = m_inner.GetType().GetField(fieldName);
            if (fieldInfo == null)
            {
                throw new Service.FieldNotPresentException();
            }
            if ((version != OxoServiceVersion.VERSION_1) && omitIfPossible)
            {
                fieldInfo.SetValue(m_inner, null);
            }
            else
            {
                fieldInfo.SetValue(m_inner, _value);
            }
        }

        public OxoServiceVersion version
        {
            get
            {
                return (OxoServiceVersion)m_version;
            }
            set
            {
                m_version = value;
            }
        }
    }
}

namespace GallaRen.Service
{
    /// <summary>Thrown when a wrapped structure has no field of the given name.</summary>
    public class FieldNotPresentException : Exception
    {
    }
}
