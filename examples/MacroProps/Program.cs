// Example: what a caller of VsMacroHierarchyLib writes. A macro project's properties are handed
// out as IProjectProps; a caller that gets only a dispatch ID from _PROJECTDISPIDS finds the
// property that answers to it by the interface's DispId attributes.
using System;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using VsMacroHierarchyLib;

class MacroProject : IProjectProps
{
    public string Name { get; set; }
    public string Path { get; set; }
    public string Security { get; set; }
    public string StorageFormat { get; set; }
}

static class Program
{
    static object Read(IProjectProps props, _PROJECTDISPIDS id)
    {
        PropertyInfo property = typeof(IProjectProps).GetProperties()
            .First(p => p.GetCustomAttribute<DispIdAttribute>().Value == (int)id);
        return property.GetValue(props);
    }

    static void Main(string[] args)
    {
        IProjectProps project = new MacroProject
        {
            Name = args.Length > 0 ? args[0] : "LaoMacros",
            Path = args.Length > 1 ? args[1] : @"C:\Macros\LaoMacros.vsmacros",
            Security = "Medium",
            StorageFormat = "Binary"
        };
        foreach (_PROJECTDISPIDS id in Enum.GetValues(typeof(_PROJECTDISPIDS)))
            Console.WriteLine("{0} = {1}", id, Read(project, id));
    }
}
