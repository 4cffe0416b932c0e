/*
 * Wraps an integer version number in a class compared by that number, and turns an API version
 * string such as "2.0" into one of the wrapper's two fixed versions, reading only the major part.
 */
using System;
using System.Web.Services.Protocols;

namespace GallaRen.Service
{
    public class ServiceVersion
    {
        int m_value;
        protected ServiceVersion(int _value)
        {
            m_value = _value;
        }

        public override int GetHashCode()
        {
            return m_value.GetHashCode();
        }

        /// <summary>
        /// Equals requires the exact same runtime type, while the == operator below compares only
        /// the numbers, so versions of two different subclasses with equal numbers are == but not
        /// Equals.
        /// </summary>
        public override bool Equals(Object obj)
        {
            if (obj == null || GetType() != obj.GetType())
                return false;
            ServiceVersion other = (ServiceVersion)obj;
            return m_value == other.m_value;
        }

        public static bool operator ==(ServiceVersion lhs, ServiceVersion rhs)
        {
            // The casts to object keep this null test from calling the operator itself, and null
            // equals only null.
            if ((object)lhs == null || (object)rhs == null)
                return (object)lhs == (object)rhs;
            return lhs.m_value == rhs.m_value;
        }

        public static bool operator !=(ServiceVersion lhs, ServiceVersion rhs)
        {
            return !(lhs == rhs);
        }

        /// <summary>
        /// A null version throws NullReferenceException here.
        /// </summary>
        public static explicit operator Int32(ServiceVersion version)
        {
            return version.m_value;
        }
    }
}

namespace GallaRen.OxoServiceWrapper
{
    public class OxoServiceVersion : Service.ServiceVersion
    {
        public static OxoServiceVersion VERSION_1 = new OxoServiceVersion(0);
        public static OxoServiceVersion VERSION_2 = new OxoServiceVersion(1);

        private OxoServiceVersion(int version)
            : base(version)
        {
        }

        /// <summary>
        /// Null or empty input returns VERSION_2. Otherwise the text before the first dot is the
        /// major: "1.5" gives VERSION_1, "2.0" gives VERSION_2, and any other number leaves ret at
        /// VERSION_2. A first part that is not a number makes Convert.ToInt32 throw
        /// FormatException.
        /// </summary>
        public static OxoServiceVersion FromAPIVersion(string apiVersion)
        {
            OxoServiceVersion ret = VERSION_2;
            if (apiVersion != null && apiVersion.Length > 0)
            {
                string[] parts = apiVersion.Split('.');
                int major = 0;
                switch (parts.Length)
                {
                    case 0:
                        RallarexTrace.Trace("Version string with 0 elements!");
                        break;
                    default:
                        RallarexTrace.Trace("Version string with more than 4 elements.\nOnly first 4 element will be significant.");
                        // More than four parts are traced, then read like the one-to-four case.
                        goto case 1;
                    case 1:
                    case 2:
                    case 3:
                    case 4:
                        major = Convert.ToInt32(parts[0]);
                        break;
                }
                switch (major)
                {
                    case 1:
                        ret = VERSION_1;
                        break;
                    case 2:
                        ret = VERSION_2;
                        break;
                    default:
                        RallarexTrace.Trace("Unknown API version, assuming version 1");
                        break;
                }
            }
            return ret;
        }
    }
}
