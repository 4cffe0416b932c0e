/*
 * Base for the SOAP wrappers: keeps the proxy version and the SOAP client that subclasses assign
 * to m_inner in their constructors. It forwards Dispose, Proxy, Timeout and Url to that client, so
 * none of them may be used before m_inner is set.
 */
using System;
using System.Net;
using System.Web.Services.Protocols;

namespace GallaRen.Service
{
    public abstract class ServiceWrapper
    {
        protected SoapHttpClientProtocol m_inner;
        protected ServiceVersion m_version;

        protected ServiceWrapper(ServiceVersion version)
        {
            m_version = version;
        }

        public void Dispose()
        {
            m_inner.Dispose();
        }

        public IWebProxy Proxy
        {
            get
            {
                return m_inner.Proxy;
            }
            set
            {
                m_inner.Proxy = value;
            }
        }

        /// <summary>
        /// The value is the SOAP client's timeout in milliseconds.
        /// </summary>
        public int Timeout
        {
            get
            {
                return m_inner.Timeout;
            }
            set
            {
                m_inner.Timeout = value;
            }
        }

        public String Url
        {
            get
            {
                return m_inner.Url;
            }
            set
            {
                m_inner.Url = value;
            }
        }
    }
}
