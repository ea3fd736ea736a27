/*
 * Declares two imported COM interfaces, a customer record and a business location, that the
 * runtime binds to an existing COM component by the GUIDs below. A caller fills a DFCustomer's
 * properties, then passes it to the location's AddCustomer; appointments and transactions attach
 * to a customer by its ID string. The location can also write its data out as XML or post it to a
 * server.
 */
using System;
using System.Runtime.InteropServices;

namespace D3COMSvr
{
    // IDFCustomer

    [Guid("8703DDF6-A1E6-4626-8E63-C96F8320361B")]
    [ComImport]
    public interface IDFCustomer
    {
        [DispId(101)]bool Create(string ID);
        /// <summary>
        /// With no InterfaceType attribute these interfaces are dual, so vtable slots follow
        /// declaration order, including each property's set-then-get accessor order; reordering or
        /// inserting members shifts the slots.
        /// </summary>
        [DispId(103)]string LastName { set; get; }
        [DispId(104)]string FirstName { set; get; }
        [DispId(108)]DateTime FirstVisit { set; get; }
        [DispId(109)]DateTime LastVisit { set; get; }
        [DispId(110)]string Type_ { set; get; }
        [DispId(111)]string Entity { set; get; }
        [DispId(114)]string Salutation { set; get; }
        [DispId(116)]DateTime Birthday { set; get; }
        /// <summary>
        /// sbyte is signed, so values range from -128 to 127.
        /// </summary>
        [DispId(117)]sbyte BirthdayMonth { set; get; }
        [DispId(118)]sbyte BirthdayDay { set; get; }
        [DispId(119)]string Address1 { set; get; }
        [DispId(120)]string Address2 { set; get; }
        [DispId(121)]string City { set; get; }
        [DispId(122)]string State { set; get; }
        [DispId(123)]string Zip { set; get; }
        [DispId(125)]string Email { set; get; }
        [DispId(126)]string Website { set; get; }
        [DispId(127)]string HomePhone { set; get; }
        [DispId(128)]string WorkPhone { set; get; }
        [DispId(129)]string CellPhone { set; get; }
        [DispId(132)]string Pager { set; get; }
    }

    // IDFBusinessLocation

    [Guid("E4B2509F-C3C2-41FD-9544-B715F13D8449")]
    [ComImport]
    public interface IDFBusinessLocation
    {
        [DispId(101)]string UserName { set; get; }
        /// <summary>
        /// ErrMsg is passed by reference as a BSTR, so the component can write a message back into
        /// the caller's variable.
        /// </summary>
        [DispId(103)]bool AddCustomer([In][MarshalAs(UnmanagedType.Interface)] DFCustomer Customer, [In, Out, Optional][MarshalAs(UnmanagedType.BStr)] ref string ErrMsg);
        [DispId(105)]bool AddCustomerAppointment([In][MarshalAs(UnmanagedType.BStr)] string CustomerID, [In][MarshalAs(UnmanagedType.Interface)] DFAppointment Appointment, [In, Out, Optional][MarshalAs(UnmanagedType.BStr)] ref string ErrMsg);
        [DispId(106)]void Init();
        [DispId(107)]bool AddCustomerTransaction([In][MarshalAs(UnmanagedType.BStr)] string CustomerID, [In][MarshalAs(UnmanagedType.Interface)] DFTransaction Transaction, [In, Out, Optional][MarshalAs(UnmanagedType.BStr)] ref string ErrMsg);
        /// <summary>
        /// The default value is stored in the parameter's metadata, not enforced by the callee.
        /// </summary>
        [DispId(108)]void SaveAsXML([In, DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)] string filePath);
        [DispId(109)]void PostToServer([In]DFEnums_PostToServer Option, [In, Out, Optional][MarshalAs(UnmanagedType.BStr)] ref string ReturnMsg);
        [DispId(110)]string License {[return: MarshalAs(UnmanagedType.BStr)]get; [param: In, MarshalAs(UnmanagedType.BStr)]set; }
        [DispId(111)]string ManagementSystemName { [return: MarshalAs(UnmanagedType.BStr)]get; [param: In, MarshalAs(UnmanagedType.BStr)]set; }
        [DispId(112)]string ManagementSystemVersion { [return: MarshalAs(UnmanagedType.BStr)]get; [param: In, MarshalAs(UnmanagedType.BStr)]set; }
        /// <summary>
        /// The enum crosses the COM boundary as its underlying integer value.
        /// </summary>
        [DispId(113)]DFEnums_DebugLevel DebugLevel { get; [param: In]set; }
        [DispId(114)]string LogFileLocation { [return: MarshalAs(UnmanagedType.BStr)]get; [param: In, MarshalAs(UnmanagedType.BStr)]set; }
        [DispId(115)]string Password { [return: MarshalAs(UnmanagedType.BStr)]get; [param: In, MarshalAs(UnmanagedType.BStr)]set; }

        /// <summary>
        /// Write-only, so the current value can't be read back through this interface.
        /// </summary>
        [DispId(136)]bool PostToServer_KeepXML { set; }
    }
}
