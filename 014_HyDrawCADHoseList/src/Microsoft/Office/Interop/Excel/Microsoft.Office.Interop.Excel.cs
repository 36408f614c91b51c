/*
 * Declares only the Excel Range and Worksheet COM members that the program calls, as embedded
 * interop types identified by their GUIDs. Optional parameters let callers leave out arguments,
 * and Excel then applies its defaults.
 */
using Microsoft.Office.Interop.Excel;
using System.Runtime;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
namespace Microsoft.Office.Interop.Excel {
    using System;
    using System.Runtime.InteropServices;
    /// <summary>
    /// This is a dispatch-only interface, so members are invoked through IDispatch by DispId.
    /// Changing a DispId would call a different Excel member.
    /// </summary>
    [ComImport()]
    [TypeIdentifier()]
    [Guid("00020846-0000-0000-C000-000000000046")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface Range : System.Collections.IEnumerable {

        [MethodImpl(MethodImplOptions.PreserveSig)]
        [DispId(237)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object AutoFit();

        [MethodImpl(MethodImplOptions.PreserveSig)]
        [DispId(111)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Clear();

        [DispId(241)]
        Range Columns {
            [MethodImpl(MethodImplOptions.PreserveSig)]
            [DispId(241)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// The default member, DispId 0, reads or writes range[row, column] relative to the range,
        /// using 1-based Excel indices.
        /// </summary>
        [IndexerName("_Default")]
        [DispId(0)]
        object this[[In, Optional, MarshalAs(UnmanagedType.Struct)] object RowIndex, [In, Optional, MarshalAs(UnmanagedType.Struct)] object ColumnIndex] {
            [MethodImpl(MethodImplOptions.PreserveSig)]
            [DispId(0)]
            [return: MarshalAs(UnmanagedType.Struct)]
            get;
            [MethodImpl(MethodImplOptions.PreserveSig)]
            [DispId(0)]
            [param: In]
            [param: MarshalAs(UnmanagedType.Struct)]
            set;
        }

        [DispId(193)]
        object NumberFormat {
            [MethodImpl(MethodImplOptions.PreserveSig)]
            [DispId(193)]
            [return: MarshalAs(UnmanagedType.Struct)]
            get;
            [MethodImpl(MethodImplOptions.PreserveSig)]
            [DispId(193)]
            [param: In]
            [param: MarshalAs(UnmanagedType.Struct)]
            set;
        }
    }

    [ComImport()]
    [TypeIdentifier()]
    [Guid("000208D8-0000-0000-C000-000000000046")]
    public interface _Worksheet {

        /// <summary>
        /// Returns a Range over every cell of the sheet, which callers index by row and column.
        /// </summary>
        [DispId(238)]
        Range Cells {
            [DispId(238)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Cell1 alone may be an address such as "A1:C3", or Cell1 and Cell2 give opposite corners.
        /// </summary>
        [IndexerName("Range")]
        [DispId(197)]
        Range this[[In()] [MarshalAs(UnmanagedType.Struct)] object Cell1, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Cell2] {
            [DispId(197)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Only Filename is required, and any argument left out takes Excel's default.
        /// </summary>
        [DispId(1925)]
        void SaveAs([In(), MarshalAs(UnmanagedType.BStr)] string Filename, [In, Optional, MarshalAs(UnmanagedType.Struct)] object FileFormat, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Password, [In, Optional, MarshalAs(UnmanagedType.Struct)] object WriteResPassword, [In, Optional, MarshalAs(UnmanagedType.Struct)] object ReadOnlyRecommended, [In, Optional, MarshalAs(UnmanagedType.Struct)] object CreateBackup, [In, Optional, MarshalAs(UnmanagedType.Struct)] object AddToMru, [In, Optional, MarshalAs(UnmanagedType.Struct)] object TextCodepage, [In, Optional, MarshalAs(UnmanagedType.Struct)] object TextVisualLayout, [In, Optional, MarshalAs(UnmanagedType.Struct)] object Local);
    }
}
