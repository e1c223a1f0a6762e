// Stand-in for the enumerations of the ExcelCreator 6 spreadsheet library (AdvanceSoftware),
// holding only the members that Belnedex.ExBook.EC and VALVIRIO.SystemDrawing name.
namespace ExcelCreator6
{
    /// <summary>Border line styles; xlLineNone is 0 (VALVIRIO.SystemDrawing also passes a plain 0 for no line).</summary>
    public enum xlBorderStyle
    {
        xlLineNone = 0,
        xlLineDashDot,
        xlLineDashDotDot,
        xlLineDashed,
        xlLineDotted,
        xlLineDouble,
        xlLineHair,
        xlLineMedium,
        xlLineMediumDashDot,
        xlLineMediumDashDotDot,
        xlLineMediumDashed,
        xlLineSlantDashDot,
        xlLineThick,
        xlLineThin
    }

    /// <summary>Font style of a cell.</summary>
    public enum xlFontStyle
    {
        fsNormal = 0,
        fsBold = 1
    }

    /// <summary>What Clear removes.</summary>
    public enum xlClearMode
    {
        /// <summary>Values only; the formatting stays.</summary>
        xlCNull
    }

    /// <summary>Which end point MaxArea reports.</summary>
    public enum xlMaxEndPoint
    {
        /// <summary>The last used row and column of the sheet.</summary>
        xarMaxPoint
    }

    /// <summary>Scale mode of the book.</summary>
    public enum xlScaleMode
    {
        xlScaleA4
    }

    /// <summary>Result of the last operation.</summary>
    public enum xlErrorNo
    {
        XL_SUCCESS = 0,
        XL_ERROR
    }

    /// <summary>Horizontal alignment of a cell.</summary>
    public enum xlPosHorz
    {
        Right
    }

    /// <summary>Header or footer.</summary>
    public enum xlHeaderFooterType
    {
        xlFooter
    }
}
