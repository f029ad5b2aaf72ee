/*
 * Declares the .NET side of ZWCAD's COM automation surface: an interface for a drawing object's
 * name, enums whose integer values mirror the type library's constants, and interfaces for paper
 * space, the utility object and selection sets. Each interface member carries a DispId that the
 * runtime uses to reach the matching host member, and enum arguments cross as plain integers.
 * Points, indexes, vertex lists and filters are typed object and marshaled as VARIANTs, so the
 * caller builds their contents and the host interprets them. Collection interfaces expose DispId
 * -4 through a custom marshaler so that C# foreach can walk them.
 */
namespace ZWCAD
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Interop type: the GUID and DispIds must match the ZWCAD type library exactly, since
    /// calls are dispatched by these numbers, not by member names.
    /// </summary>
    [ComImport, Guid("1F0BDC7C-A414-4A46-A4D6-AC2A6F8FC375")]
    public interface IZcadObject
    {
        /// <summary>
        /// Only a getter is declared, so the name can be read but not set through this interface.
        /// </summary>
        [DispId(0x401)]
        string ObjectName { [DispId(0x401)][return: MarshalAs(UnmanagedType.BStr)] get; }
    }

    /// <summary>
    /// This enum stands for the type library's own type, so values cross the COM
    /// boundary as the same integers; members may be listed in any order, but each value must stay
    /// as declared.
    /// </summary>
    [Guid("8B2FC4C2-FBF3-4A41-809C-A98DBCF45E5D")]
    public enum ZCAD_COLOR
    {
        /// <summary>
        /// zcByBlock 0 and zcByLayer 0x100 (256) lie outside the 1 to 7 range of the named colours,
        /// so neither collides with a colour index.
        /// </summary>
        zcByBlock = 0,
        zcBlue = 5,
        zcByLayer = 0x100,
        zcCyan = 4,
        zcGreen = 3,
        zcMagenta = 6,
        zcRed = 1,
        zcWhite = 7,
        zcYellow = 2
    }

    [Guid("918A27ED-8350-422F-9BD0-DB75EC0E4F0F")]
    public enum ZcActiveSpace
    {
        /// <summary>
        /// Model space is 1 and paper space 0, so default(ZcActiveSpace) is zcPaperSpace, not model
        /// space.
        /// </summary>
        zcModelSpace = 1,
        zcPaperSpace = 0
    }

    [Guid("6C96CBEC-1D4C-4542-969B-86F669FEC6C9")]
    public enum ZcAttachmentPoint
    {
        /// <summary>
        /// Values number a 3x3 grid row by row from the top left as (row-1)*3 + column, so bottom
        /// centre is (3-1)*3 + 2 = 8.
        /// </summary>
        zcAttachmentPointBottomCenter = 8,
        zcAttachmentPointBottomLeft = 7,
        zcAttachmentPointBottomRight = 9,
        zcAttachmentPointMiddleCenter = 5,
        zcAttachmentPointMiddleLeft = 4,
        zcAttachmentPointMiddleRight = 6,
        zcAttachmentPointTopCenter = 2,
        zcAttachmentPointTopLeft = 1,
        zcAttachmentPointTopRight = 3
    }

    [Guid("55A55AB0-C6AD-4CCF-A3DD-D71A72A452D1")]
    public enum ZcAttributeMode
    {
        /// <summary>
        /// Each nonzero value is a single distinct bit, so OR-ed combinations stay distinguishable;
        /// for instance Invisible | Verify gives 1 | 4 = 5, which no single member equals.
        /// </summary>
        zcAttributeModeConstant = 2,
        zcAttributeModeInvisible = 1,
        zcAttributeModeLockPosition = 0x10,
        zcAttributeModeMultipleLine = 0x20,
        zcAttributeModeNormal = 0,
        zcAttributeModePreset = 8,
        zcAttributeModeVerify = 4
    }

    [Guid("878812BC-D268-41E9-9292-4704BCA8730A")]
    public enum ZcCellAlignment
    {
        /// <summary>
        /// Uses the same 1 to 9 grid numbering as ZcAttachmentPoint, so MiddleCenter is 5 in both
        /// enums.
        /// </summary>
        zcBottomCenter = 8,
        zcBottomLeft = 7,
        zcBottomRight = 9,
        zcMiddleCenter = 5,
        zcMiddleLeft = 4,
        zcMiddleRight = 6,
        zcTopCenter = 2,
        zcTopLeft = 1,
        zcTopRight = 3
    }

    [Guid("E397177C-369B-4C7B-ABD0-20F948D8BAB0")]
    public enum ZcCellType
    {
        /// <summary>
        /// zcUnknownCell is 0, so it is the value default(ZcCellType) yields.
        /// </summary>
        zcBlockCell = 2,
        zcTextCell = 1,
        zcUnknownCell = 0
    }

    [Guid("91655BE6-318D-4F17-AB1A-17A90FDB02D5")]
    public enum ZcColor
    {
        /// <summary>
        /// Same names and numbers as ZCAD_COLOR, so a value cast from one enum to the other through
        /// int keeps its meaning, e.g. zcRed is 1 in both.
        /// </summary>
        zcBlue = 5,
        zcByBlock = 0,
        zcByLayer = 0x100,
        zcCyan = 4,
        zcGreen = 3,
        zcMagenta = 6,
        zcRed = 1,
        zcWhite = 7,
        zcYellow = 2
    }

    [Guid("047C68C9-6BB0-498D-AC16-F6C441F1A91C")]
    public enum ZcCoordinateSystem
    {
        /// <summary>
        /// These are the values passed as FromCoordSystem and ToCoordSystem to
        /// TranslateCoordinates; zcWorld is 0 and so is the default value.
        /// </summary>
        zcDisplayDCS = 2,
        zcOCS = 4,
        zcPaperSpaceDCS = 3,
        zcUCS = 1,
        zcWorld = 0
    }

    [Guid("9D21FC53-EFC1-4337-91FA-2241ECCB360B")]
    public enum ZcExtendOption
    {
        /// <summary>
        /// zcExtendBoth equals zcExtendThisEntity | zcExtendOtherEntity (1 | 2 = 3), so each bit
        /// selects one of the two entities.
        /// </summary>
        zcExtendBoth = 3,
        zcExtendNone = 0,
        zcExtendOtherEntity = 2,
        zcExtendThisEntity = 1
    }

    [Guid("6EAEA175-606B-4C10-A37C-13BF7C560F42")]
    public enum ZcHatchStyle
    {
        zcHatchStyleIgnore = 2,
        zcHatchStyleNormal = 0,
        zcHatchStyleOuter = 1
    }

    [Guid("799452AA-AC81-491C-A086-9403B70A20C6")]
    public enum ZcLeaderType
    {
        /// <summary>
        /// Value 1 marks a spline and value 2 an arrow: zcSplineWithArrow is 1 | 2 = 3, and
        /// zcLineNoArrow has neither bit.
        /// </summary>
        zcLineNoArrow = 0,
        zcLineWithArrow = 2,
        zcSplineNoArrow = 1,
        zcSplineWithArrow = 3
    }

    [Guid("ACE4C627-318E-46B3-B7C4-1293883A7366")]
    public enum ZcPlotPaperUnits
    {
        zcInches = 0,
        zcMillimeters = 1,
        zcPixels = 2
    }

    [Guid("F270F984-F927-414F-BA3E-22A2DC3358BF")]
    public enum ZcRegenType
    {
        zcActiveViewport = 0,
        zcAllViewports = 1
    }

    [Guid("F25593CC-073C-48BC-A4C0-2F9039E51E70")]
    public enum ZcSelect
    {
        /// <summary>
        /// The mode is passed as Mode to Select and SelectByPolygon; the polygon forms take 6 and 7
        /// after the other six modes.
        /// </summary>
        zcSelectionSetAll = 5,
        zcSelectionSetCrossing = 1,
        zcSelectionSetCrossingPolygon = 7,
        zcSelectionSetFence = 2,
        zcSelectionSetLast = 4,
        zcSelectionSetPrevious = 3,
        zcSelectionSetWindow = 0,
        zcSelectionSetWindowPolygon = 6
    }

    [DefaultMember("Item"), Guid("5B43C7B6-D462-41FD-8BCF-60CC14462A85"), ComImport]
    public interface IZcadPaperSpace : IZcadBlock
    {
        /// <summary>
        /// DispId 0 is the dispatch default member, which the DefaultMember attribute also names;
        /// Index is sent as a VARIANT, so any value the host accepts as an index can be passed.
        /// </summary>
        [DispId(0)][return: MarshalAs(UnmanagedType.Interface)]
        ZcadEntity Item([In, MarshalAs(UnmanagedType.Struct)] object Index);
        /// <summary>
        /// DispId -4 is the standard enumerator member; the custom marshaler turns the host's
        /// enumerator into an IEnumerator so the collection can be walked with foreach.
        /// </summary>
        [DispId(-4)][return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        IEnumerator GetEnumerator();
        [return: MarshalAs(UnmanagedType.Interface)][DispId(0x61C)]
        ZcadPolyline AddPolyline([In, MarshalAs(UnmanagedType.Struct)] object VerticesList);
        /// <summary>
        /// Password is optional; when a caller leaves it out, the interop layer sends a
        /// missing-argument marker instead of a value.
        /// </summary>
        [DispId(0x62A)][return: MarshalAs(UnmanagedType.Interface)]
        ZcadBlockReference InsertBlock([In, MarshalAs(UnmanagedType.Struct)] object InsertionPoint, [In, MarshalAs(UnmanagedType.BStr)] string Name, [In] double Xscale, [In] double Yscale, [In] double Zscale, [In] double Rotation, [MarshalAs(UnmanagedType.Struct), In, Optional] object Password);
    }

    [Guid("F70DECBD-526A-4502-A1D8-F5D4CDF3C51B"), ComImport]
    public interface IZcadUtility
    {
        /// <summary>
        /// Displacement is an int rather than a bool, and OCSNormal may be left out like the other
        /// optional VARIANT arguments.
        /// </summary>
        [DispId(0x60020004)][return: MarshalAs(UnmanagedType.Struct)]
        object TranslateCoordinates([In, MarshalAs(UnmanagedType.Struct)] object Point, [In] ZcCoordinateSystem FromCoordSystem, [In] ZcCoordinateSystem ToCoordSystem, [In] int Displacement, [In, MarshalAs(UnmanagedType.Struct), Optional] object OCSNormal);
        [DispId(0x6002000A)][return: MarshalAs(UnmanagedType.BStr)]
        string GetString([In] int HasSpaces, [Optional, In, MarshalAs(UnmanagedType.Struct)] object Prompt);
        [DispId(0x6002000C)]
        double AngleFromXAxis([In, MarshalAs(UnmanagedType.Struct)] object StartPoint, [In, MarshalAs(UnmanagedType.Struct)] object EndPoint);
        [return: MarshalAs(UnmanagedType.Struct)][DispId(0x60020010)]
        object GetPoint([Optional, MarshalAs(UnmanagedType.Struct), In] object Point, [Optional, In, MarshalAs(UnmanagedType.Struct)] object Prompt);
        [DispId(0x60020011)][return: MarshalAs(UnmanagedType.Struct)]
        object PolarPoint([In, MarshalAs(UnmanagedType.Struct)] object Point, [In] double Angle, [In] double Distance);
        /// <summary>
        /// Both results come back through out parameters: the picked object as an IDispatch
        /// reference and the pick point as a VARIANT.
        /// </summary>
        [DispId(0x60020013)]
        void GetEntity([MarshalAs(UnmanagedType.IDispatch)] out object Object, [MarshalAs(UnmanagedType.Struct)] out object PickedPoint, [MarshalAs(UnmanagedType.Struct), Optional, In] object Prompt);
    }

    [DefaultMember("Item"), Guid("BE8E8235-1705-4CD1-9F6C-7F9F571DE996"), ComImport]
    public interface IZcadSelectionSet : IEnumerable
    {
        [DispId(0)][return: MarshalAs(UnmanagedType.Interface)]
        ZcadEntity Item([In, MarshalAs(UnmanagedType.Struct)] object Index);
        [DispId(1)]
        int Count { [DispId(1)] get; }
        /// <summary>
        /// Although the interface inherits IEnumerable, this declaration with DispId -4 and the
        /// custom marshaler routes enumeration through the host's enumerator.
        /// </summary>
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")][DispId(-4)]
        IEnumerator GetEnumerator();
        [DispId(2)]
        string Name { [DispId(2)][return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(3)]
        void Highlight([In] bool bFlag);
        [DispId(9)]
        void Clear();
        /// <summary>
        /// Point1, Point2 and the filter pair are optional VARIANTs; FilterType and FilterData
        /// travel as two separate arguments side by side.
        /// </summary>
        [DispId(10)]
        void Select([In] ZcSelect Mode, [In, MarshalAs(UnmanagedType.Struct), Optional] object Point1, [In, MarshalAs(UnmanagedType.Struct), Optional] object Point2, [In, MarshalAs(UnmanagedType.Struct), Optional] object FilterType, [MarshalAs(UnmanagedType.Struct), Optional, In] object FilterData);
        [DispId(11)]
        void SelectAtPoint([In, MarshalAs(UnmanagedType.Struct)] object Point, [In, Optional, MarshalAs(UnmanagedType.Struct)] object FilterType, [In, Optional, MarshalAs(UnmanagedType.Struct)] object FilterData);
        /// <summary>
        /// PointsList carries the polygon's vertices as one VARIANT, while Mode picks one of the
        /// ZcSelect values.
        /// </summary>
        [DispId(12)]
        void SelectByPolygon([In] ZcSelect Mode, [In, MarshalAs(UnmanagedType.Struct)] object PointsList, [Optional, MarshalAs(UnmanagedType.Struct), In] object FilterType, [MarshalAs(UnmanagedType.Struct), Optional, In] object FilterData);
        [DispId(13)]
        void SelectOnScreen([In, Optional, MarshalAs(UnmanagedType.Struct)] object FilterType, [MarshalAs(UnmanagedType.Struct), Optional, In] object FilterData);
        [DispId(14)]
        void Delete();
    }
}
