// Stand-in for NetOffice's Office types that the add-in uses: the ribbon's callback arguments and
// the shape types. The enum values are Office's own.
namespace NetOffice.OfficeApi
{
    /// <summary>The ribbon that the host hands to the onLoad callback.</summary>
    public interface IRibbonUI
    {
    }

    /// <summary>The ribbon control that the host hands to a button's callbacks.</summary>
    public interface IRibbonControl
    {
    }
}

namespace NetOffice.OfficeApi.Enums
{
    public enum MsoShapeType
    {
        msoOLEControlObject = 12,
        msoPlaceholder = 14,
    }
}
