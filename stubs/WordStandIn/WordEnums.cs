// Stand-in for the Word interop enums that the add-in names (the values are Word's).
namespace Microsoft.Office.Interop.Word
{
    /// <summary>
    /// Each enum holds only a few of Word's members; others, such as WdUnits.wdCharacter, can't be
    /// named.
    /// </summary>
    public enum WdBreakType { wdSectionBreakNextPage = 2, wdPageBreak = 7 }
    public enum WdDropPosition { wdDropNone = 0, wdDropNormal = 1, wdDropMargin = 2 }
    public enum WdUnits { wdParagraph = 4 }
    public enum WdPageNumberStyle { wdPageNumberStyleArabic = 0 }
    public enum WdInformation { wdActiveEndSectionNumber = 2, wdActiveEndPageNumber = 3, wdWithInTable = 12 }
    public enum WdHeaderFooterIndex { wdHeaderFooterPrimary = 1, wdHeaderFooterEvenPages = 3 }
    public enum WdReplace { wdReplaceNone = 0, wdReplaceOne = 1, wdReplaceAll = 2 }
    public enum WdStatistic { wdStatisticPages = 2 }
    public enum WdFindWrap { wdFindContinue = 1 }
    public enum WdColorIndex { wdAuto = 0 }
    public enum WdSelectionType { wdSelectionIP = 1, wdSelectionNormal = 2, wdSelectionInlineShape = 7 }
    public enum WdCollapseDirection { wdCollapseEnd = 0, wdCollapseStart = 1 }
    public enum WdSaveOptions { wdPromptToSaveChanges = -2 }
    public enum WdGoToItem { wdGoToPage = 1 }
    public enum WdGoToDirection { wdGoToFirst = 1 }
    public enum WdBuiltInProperty { wdPropertyTemplate = 6 }
}
