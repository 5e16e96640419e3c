/*
 * Declares the COM interop layer for a macro hierarchy: dispatch property interfaces, a creatable
 * host extender coclass and two event sink helpers. The string properties are exchanged as BSTRs
 * and identified by fixed DISPIDs. No ComImport member has a managed body, so the runtime forwards
 * each call to the underlying COM object, and the attributes alone set the contract. The DISPID
 * enums repeat the DispId numbers on IProjectProps and IRootProps, so a change on one side must be
 * matched on the other. Each sink helper holds only a cookie field and implements an event
 * interface that declares no members.
 */
namespace VsMacroHierarchyLib
{
    
    
    /// <summary>
    /// ClassInterfaceType.None exposes no class interface, so COM sees this sink only through
    /// _dispEnvironmentEvents; FHidden keeps it out of type library browsers.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class _dispEnvironmentEvents_SinkHelper : _dispEnvironmentEvents
    {
        
        /// <summary>
        /// Public so code outside the class can store and read the connection cookie; it holds 0
        /// from construction until a value is written.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// Internal, so only code in this assembly can create a sink.
        /// </summary>
        internal _dispEnvironmentEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
        }
    }
    
    /// <summary>
    /// Same shape as the environment sink, but bound to _dispVSHostExtender, the source interface
    /// that VSHostExtenderClass names in its ComSourceInterfaces.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class _dispVSHostExtender_SinkHelper : _dispVSHostExtender
    {
        
        /// <summary>
        /// Each sink instance keeps its own cookie, 0 until written, so two sinks never share a
        /// value.
        /// </summary>
        public int m_dwCookie;
        
        internal _dispVSHostExtender_SinkHelper()
        {
            this.m_dwCookie = 0;
        }
    }
    
    /// <summary>
    /// Flagged as deriving from IDispatch, so late-bound clients reach each member by its DispId
    /// rather than by its C# name.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("A16C9190-DCB2-41BF-9A80-892CBF1A63E0")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface IMacroProps
    {
        
        /// <summary>
        /// Late-bound callers ask for id 1, so renaming this property in C# changes nothing for
        /// them, while changing the number breaks them.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        string Name
        {
            // The getter's return value and the setter's parameter are marshaled separately, which
            // is why each accessor carries its own BStr attribute.
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            // A managed string goes out as a BSTR, and a null string is passed as a null BSTR.
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// FHidden on both accessors keeps Description out of browsing tools, yet it stays callable
        /// through DISPID 2.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        string Description
        {
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
            get;
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
            set;
        }
    }
    
    /// <summary>
    /// Holds only Name at DISPID 1, under the same BSTR and id rules as IMacroProps.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("7B08E7B4-50C5-4DF9-97EB-A27AC283E2FC")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface IModuleProps
    {
        
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        string Name
        {
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }
    }
    
    /// <summary>
    /// Four string properties at DISPIDs 1 through 4, the same numbers that _PROJECTDISPIDS lists.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("D7C82504-8527-427E-B520-CD1ED07B6D9A")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface IProjectProps
    {
        
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        string Name
        {
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// _PROJECTDISPIDS names DISPID 2 PROJECTDISPID_File; the number, not the name, links the
        /// two, so both refer to this Path property.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(2)]
        string Path
        {
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// Security is exchanged as a BSTR string like every other property here, not as a number.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(3)]
        string Security
        {
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }
        
        /// <summary>
        /// DISPID 4, listed in _PROJECTDISPIDS as PROJECTDISPID_StorageFormat.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(4)]
        string StorageFormat
        {
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            set;
        }
    }
    
    /// <summary>
    /// Holds one property, DefaultSecurity at DISPID 1, which matches ROOTDISPID_DefaultSecurity.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("5D4E8B85-826F-4657-9F37-B17C216659D3")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface IRootProps
    {
        
        /// <summary>
        /// Both accessors are FHidden, so browsers omit the property while calls by id still reach
        /// it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1)]
        string DefaultSecurity
        {
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
            get;
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
            set;
        }
    }
    
    /// <summary>
    /// ComSourceInterfaces takes a null-separated list of fully qualified interface names that ends
    /// in a double null, so here _dispVSHostExtender is the only event source; FCanCreate marks the
    /// class creatable, and with ComImport, constructing it creates the COM object from this
    /// class's GUID.
    /// </summary>
    [System.Runtime.InteropServices.ComSourceInterfacesAttribute("VsMacroHierarchyLib._dispVSHostExtender\0\0")]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.GuidAttribute("3134A388-DF9B-44EC-AE83-CA9F6780A1DC")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class VSHostExtenderClass : _VSHostExtender, VSHostExtender, _dispVSHostExtender_Event
    {
        
        /// <summary>
        /// Extern with InternalCall means there is no managed body, so the runtime forwards the
        /// call to the COM object; it is virtual because it implements _VSHostExtender.Delete.
        /// </summary>
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Delete();
        
        /// <summary>
        /// Forwards the same way as Delete and takes and returns nothing, so a failing HRESULT
        /// reaches the caller only as an exception.
        /// </summary>
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Index();
    }
    
    /// <summary>
    /// The environment's event interface, the one that _dispEnvironmentEvents_EventProvider finds
    /// the connection point of; it declares no events of its own.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("4B59725D-5FC6-4137-8B04-6B93FD2717E0")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface _dispEnvironmentEvents
    {
    }
    
    /// <summary>
    /// The host extender's event interface, named in VSHostExtenderClass's ComSourceInterfaces; it
    /// declares no events of its own.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("524DE1F8-4A2B-44B4-809F-C9ABBDAD4462")]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface _dispVSHostExtender
    {
    }
    
    /// <summary>
    /// The coclass interface: it joins _VSHostExtender and the event interface, so that
    /// "new VSHostExtender()" creates a VSHostExtenderClass.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("61831A8D-1DD6-459B-8EA6-F5021F05C1F0")]
    [System.Runtime.InteropServices.CoClassAttribute(typeof(VSHostExtenderClass))]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface VSHostExtender : _VSHostExtender, _dispVSHostExtender_Event
    {
    }
    
    /// <summary>
    /// The values equal the DispId attributes on IProjectProps, so code that invokes by id can use
    /// these names instead of bare numbers.
    /// </summary>
    public enum _PROJECTDISPIDS
    {
        
        PROJECTDISPID_Name = 1,
        
        /// <summary>
        /// Equals the DispId of IProjectProps.Path, even though this name says File.
        /// </summary>
        PROJECTDISPID_File = 2,
        
        PROJECTDISPID_Security = 3,
        
        PROJECTDISPID_StorageFormat = 4,
    }
    
    /// <summary>
    /// Value 1 is the DISPID of IRootProps.DefaultSecurity.
    /// </summary>
    public enum _ROOTDISPIDS
    {
        
        ROOTDISPID_DefaultSecurity = 1,
    }
    
    /// <summary>
    /// FOleAutomation limits the interface to Automation-compatible types, and FDispatchable makes
    /// it reachable through IDispatch; its two methods take and return nothing, which fits that
    /// limit.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("61831A8D-1DD6-459B-8EA6-F5021F05C1F0")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute((System.Runtime.InteropServices.TypeLibTypeFlags.FOleAutomation | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable))]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public interface _VSHostExtender
    {
        
        /// <summary>
        /// FHidden keeps Delete out of browsers but leaves it callable; VSHostExtenderClass
        /// supplies it as an extern forwarder.
        /// </summary>
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Delete();
        
        /// <summary>
        /// Index is hidden and argument-free like Delete and has the same extern forwarder in
        /// VSHostExtenderClass.
        /// </summary>
        [System.Runtime.InteropServices.TypeLibFuncAttribute(System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Index();
    }
}
