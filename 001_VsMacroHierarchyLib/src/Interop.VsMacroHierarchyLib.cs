/*
 * Declares empty COM event interfaces and two sealed providers, each wrapping a COM connection
 * point container passed in as a plain object. The constructor only casts and stores the
 * container. Init then looks up one connection point by a fixed interface id and creates an empty
 * list for sink helpers. Dispose runs the object's Finalize through reflection and then suppresses
 * later finalization. The two providers share this shape and differ in the interface id they look
 * up.
 */
namespace VsMacroHierarchyLib
{
    internal interface _dispEnvironmentEvents_Event
    {
    }

    public interface _dispVSHostExtender_Event
    {
    }

    internal sealed partial class _dispEnvironmentEvents_EventProvider : global::System.IDisposable, _dispEnvironmentEvents_Event
    {
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        private global::System.Collections.ArrayList m_aEventSinkHelpers;
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        void Init()
        {
            global::System.Runtime.InteropServices.ComTypes.IConnectionPoint pICP = null;
            // The Guid byte-array constructor needs exactly 16 bytes, and this id decides which
            // connection point the container returns.
            global::System.Guid iid = new global::System.Guid(new byte[] { 0x5D, 0x72, 0x59, 0x4B, 0xC6, 0x5F, 0x37, 0x41, 0x8B, 0x04, 0x6B, 0x93, 0xFD, 0x27, 0x17, 0xE0 });
            // A failing HRESULT from this call surfaces as an exception, so m_ConnectionPoint and
            // the list stay unassigned.
            m_ConnectionPointContainer.FindConnectionPoint(ref iid, out pICP);
            m_ConnectionPoint = pICP;
            m_aEventSinkHelpers = new global::System.Collections.ArrayList();
        }

        public _dispEnvironmentEvents_EventProvider(object pContainer)
        {
            // The cast throws InvalidCastException when pContainer lacks
            // IConnectionPointContainer, and both other fields stay null until Init runs.
            m_ConnectionPointContainer = (global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)pContainer;
        }

        public void Dispose()
        {
            // Finalize is protected on object, so it is reached with NonPublic | Instance;
            // SuppressFinalize then stops the GC from running it again.
            typeof(object).GetMethod("Finalize", global::System.Reflection.BindingFlags.NonPublic | global::System.Reflection.BindingFlags.Instance).Invoke(this, null);
            global::System.GC.SuppressFinalize(this);
        }

    }

    internal sealed partial class _dispVSHostExtender_EventProvider : global::System.IDisposable, _dispVSHostExtender_Event
    {
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        private global::System.Collections.ArrayList m_aEventSinkHelpers;
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        void Init()
        {
            global::System.Runtime.InteropServices.ComTypes.IConnectionPoint pICP = null;
            // Same lookup as the other provider, with its own 16-byte interface id.
            global::System.Guid iid = new global::System.Guid(new byte[] { 0xF8, 0xE1, 0x4D, 0x52, 0x2B, 0x4A, 0xB4, 0x44, 0x80, 0x9F, 0xC9, 0xAB, 0xBD, 0xAD, 0x44, 0x62 });
            m_ConnectionPointContainer.FindConnectionPoint(ref iid, out pICP);
            m_ConnectionPoint = pICP;
            m_aEventSinkHelpers = new global::System.Collections.ArrayList();
        }

        public _dispVSHostExtender_EventProvider(object pContainer)
        {
            m_ConnectionPointContainer = (global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)pContainer;
        }

        public void Dispose()
        {
            typeof(object).GetMethod("Finalize", global::System.Reflection.BindingFlags.NonPublic | global::System.Reflection.BindingFlags.Instance).Invoke(this, null);
            global::System.GC.SuppressFinalize(this);
        }

    }
}
