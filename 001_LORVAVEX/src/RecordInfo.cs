/// <summary>
/// Holds one record's values as plain get-set properties over private fields, with no validation,
/// conversion or logic between them, plus an empty nested ReservedMarker class.
/// </summary>
internal sealed class RecordInfo
{

    #region Constructors

    public RecordInfo() { }

    #endregion

    #region Properties

    /// <summary>
    /// The constructor assigns nothing, so unset int and double properties read 0 and unset string
    /// properties read null.
    /// </summary>
    private int _sequence;

    public int Sequence
    {
        get { return _sequence; }
        set { _sequence = value; }
    }

    private int _priority;

    public int Priority
    {
        get { return _priority; }
        set { _priority = value; }
    }

    /// <summary>
    /// Every string property accepts null or empty text, and no length or format is enforced, so
    /// Email, Phone or PostalCode may hold any text at all.
    /// </summary>
    private string _label;

    public string Label
    {
        get { return _label; }
        set { _label = value; }
    }

    private string _notes;

    public string Notes
    {
        get { return _notes; }
        set { _notes = value; }
    }

    private string _reference;

    public string Reference
    {
        get { return _reference; }
        set { _reference = value; }
    }

    private string _address;

    public string Address
    {
        get { return _address; }
        set { _address = value; }
    }

    private string _street;

    public string Street
    {
        get { return _street; }
        set { _street = value; }
    }

    private string _city;

    public string City
    {
        get { return _city; }
        set { _city = value; }
    }

    private string _region;

    public string Region
    {
        get { return _region; }
        set { _region = value; }
    }

    private string _country;

    public string Country
    {
        get { return _country; }
        set { _country = value; }
    }

    private string _postalCode;

    public string PostalCode
    {
        get { return _postalCode; }
        set { _postalCode = value; }
    }

    private string _phone;

    public string Phone
    {
        get { return _phone; }
        set { _phone = value; }
    }

    private string _email;

    public string Email
    {
        get { return _email; }
        set { _email = value; }
    }

    private string _website;

    public string Website
    {
        get { return _website; }
        set { _website = value; }
    }

    private string _contact;

    public string Contact
    {
        get { return _contact; }
        set { _contact = value; }
    }

    private string _title;

    public string Title
    {
        get { return _title; }
        set { _title = value; }
    }

    /// <summary>
    /// Amount and Rate are doubles, so decimal values such as 0.1 are stored only approximately,
    /// and nothing here ties one value to the other.
    /// </summary>
    private double _amount;

    public double Amount
    {
        get { return _amount; }
        set { _amount = value; }
    }

    private double _rate;

    public double Rate
    {
        get { return _rate; }
        set { _rate = value; }
    }

    private string _tag;

    public string Tag
    {
        get { return _tag; }
        set { _tag = value; }
    }

    private string _category;

    public string Category
    {
        get { return _category; }
        set { _category = value; }
    }

    private string _summary;

    public string Summary
    {
        get { return _summary; }
        set { _summary = value; }
    }

    #endregion

    #region Nested Types

    /// <summary>
    /// Has no fields, properties or methods, so instances carry no state and default equality
    /// compares them only by reference.
    /// </summary>
    public sealed class ReservedMarker
    {
        public ReservedMarker() { }
    }

    #endregion
}
