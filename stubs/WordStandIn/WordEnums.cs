// Stand-in for the Word interop enums that the add-in names (the values are Word's).
namespace Microsoft.Office.Interop.Word
{
    public enum WdBreakType { wdSectionBreakNextPage = 2, wdPageBreak = 7 }
    public enum WdDropPosition { wdDropNone = 0, wdDropNormal = 1, wdDropMargin = 2 }
    public enum WdUnits { wdCharacter = 1, wdParagraph = 4, wdLine = 5 }
    public enum WdPageNumberStyle { wdPageNumberStyleArabic = 0 }
    public enum WdInformation { wdActiveEndSectionNumber = 2, wdActiveEndPageNumber = 3, wdWithInTable = 12 }
    public enum WdHeaderFooterIndex { wdHeaderFooterPrimary = 1, wdHeaderFooterFirstPage = 2, wdHeaderFooterEvenPages = 3 }
    public enum WdReplace { wdReplaceNone = 0, wdReplaceOne = 1, wdReplaceAll = 2 }
    public enum WdStatistic { wdStatisticWords = 0, wdStatisticPages = 2, wdStatisticParagraphs = 4 }
    public enum WdFindWrap { wdFindStop = 0, wdFindContinue = 1 }
    public enum WdColorIndex { wdAuto = 0, wdYellow = 7 }
    public enum WdSelectionType { wdSelectionIP = 1, wdSelectionNormal = 2, wdSelectionInlineShape = 7 }
    public enum WdCollapseDirection { wdCollapseEnd = 0, wdCollapseStart = 1 }
    public enum WdSaveOptions { wdDoNotSaveChanges = 0, wdSaveChanges = -1, wdPromptToSaveChanges = -2 }
    public enum WdGoToItem { wdGoToPage = 1 }
    public enum WdGoToDirection { wdGoToFirst = 1, wdGoToNext = 2 }
    public enum WdBuiltInProperty { wdPropertyTemplate = 6 }
    public enum WdParagraphAlignment { wdAlignParagraphLeft = 0, wdAlignParagraphCenter = 1, wdAlignParagraphRight = 2, wdAlignParagraphJustify = 3 }
}
