/// <summary>
/// Holds one row of the catalog table as an ID, a code and a description; CatalogRepository writes
/// the code and description columns and reads all three back into it.
/// </summary>
internal sealed class CatalogEntry
{
    private int _id;
    private string _code;
    private string _description;

    public int GetId()
    {
        return _id;
    }

    public void SetId(int id)
    {
        _id = id;
    }

    public string GetCode()
    {
        return _code;
    }

    public void SetCode(string code)
    {
        _code = code;
    }

    public string GetDescription()
    {
        return _description;
    }

    public void SetDescription(string description)
    {
        _description = description;
    }
}
