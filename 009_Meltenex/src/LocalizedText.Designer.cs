using System.CodeDom.Compiler;
using System.Diagnostics;
using System.Globalization;
using System.Resources;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
[StandardModule, GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), DebuggerNonUserCode, HideModuleName]
internal sealed class LocalizedText
{
    private static ResourceManager resourceMan;
    private static CultureInfo resourceCulture;
    internal static ResourceManager GetResourceManager()
    {
        if (object.ReferenceEquals(LocalizedText.resourceMan, null))
        {
            ResourceManager resourceMan = new ResourceManager("LanneDor_VB.Resources", typeof(LocalizedText).Assembly);
            LocalizedText.resourceMan = resourceMan;
        }
        return LocalizedText.resourceMan;
    }
    internal static CultureInfo GetCulture()
    {
        return LocalizedText.resourceCulture;
    }
    internal static void SetCulture(CultureInfo value)
    {
        LocalizedText.resourceCulture = value;
    }
}
