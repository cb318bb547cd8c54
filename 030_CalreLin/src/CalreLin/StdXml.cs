/*
 * Two disposable holders pair a node name with buffered text, one in a StringBuilder and one in a
 * plain string. Disposing either drops both references, and the StringBuilder variant empties its
 * buffer first.
 */
using System;
using System.Text;

namespace CalreLin
{
    public class XmlStartFinishNode : IDisposable
    {
        public string m_NodeName;
        public StringBuilder m_Buffer;
        protected virtual void Dispose(bool A_0)
        {
            // When false, nothing is released, since both fields are managed objects.
            if (A_0)
            {
                if (m_Buffer != null)
                {
                    // Clearing the length empties the builder itself, so any other reference to
                    // the same builder also sees it empty.
                    m_Buffer.Length = 0;
                    m_Buffer = null;
                }
                if (m_NodeName != null)
                {
                    m_NodeName = null;
                }
            }
        }
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
    public class xXmlStartFinishNode : IDisposable
    {
        public string m_NodeName;
        public string m_Buffer;
        protected virtual void Dispose(bool A_0)
        {
            if (A_0)
            {
                if (m_Buffer != null)
                {
                    m_Buffer = null;
                }
                if (m_NodeName != null)
                {
                    m_NodeName = null;
                }
            }
        }
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
