/*
 * Defines a book from a fixed code and a template of two text fields. It also manages catalog
 * entries through a CatalogRepository: a save becomes an insert or an update depending on the
 * entry id, and lookups go by id or by data row. Most operations catch failures and rethrow a new
 * Exception whose message joins a Spanish prefix with the inner message. It also reads the book's
 * subset configuration and, when none exists but the book has a positive id, builds and saves one.
 */
using System;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;

internal sealed class BookManager
{
  private CatalogRepository repository;
  /// <summary>
  /// The same value is used as the book name, the template description and the key for both subset
  /// lookups.
  /// </summary>
  private string bookCode = "AuditaIndex";
  /// <summary>
  /// Kept apart from bookCode; only GetCode and SetCode read or write it.
  /// </summary>
  private string code;

  public BookManager() => this.repository = new CatalogRepository();

  public string GetCode() => this.code;

  public void SetCode(string value) => this.code = value;

  public CLS_BookStructure CreateBookStructure(string connectionName)
  {
    try
    {
      CLS_BookInfo bookInfo = new CLS_BookInfo();
      bookInfo.Name = this.bookCode;
      bookInfo.Description = "Auditoria de documentos por carpeta";
      // The default of the enum is its zero value.
      bookInfo.Status = default(CLS_BookInfo.eStatus);
      CLS_Template template = new CLS_Template();
      template.Version = "v1.0";
      template.Description = this.bookCode;
      template.Fields = this.CreateTemplateFields();
      return new CLS_BookStructure(connectionName, bookInfo, StringLookup.wk(996461492), template);
    }
    catch (Exception ex)
    {
      // Only ex.Message is carried over, so the inner exception and its stack trace are not kept.
      throw new Exception(string.Format("Error al estructurar el libro: {0}", ex.Message));
    }
  }

  public CLS_Template_Field_Collection CreateTemplateFields()
  {
    CLS_Template_Field_Collection fieldCollection = new CLS_Template_Field_Collection();
    CLS_Template_Fields rutaCarpetaField = new CLS_Template_Fields();
    rutaCarpetaField.SectionType = '1';
    rutaCarpetaField.FieldType = "Texto";
    rutaCarpetaField.FieldName = "txtRutaCarpeta";
    rutaCarpetaField.Description = "txtRutaCarpeta";
    // Both fields share section '1' and X = 5, while Y = 5 and Y = 26 place them one above the
    // other, 21 units apart.
    rutaCarpetaField.Coord_X = 5;
    rutaCarpetaField.Coord_Y = 5;
    rutaCarpetaField.Length = 4000;
    rutaCarpetaField.Width = 250;
    rutaCarpetaField.TabIndex = 0;
    fieldCollection.Add(rutaCarpetaField);
    CLS_Template_Fields timbreField = new CLS_Template_Fields();
    timbreField.SectionType = '1';
    timbreField.FieldType = "Texto";
    timbreField.FieldName = "txtTimbre";
    timbreField.Description = "txtTimbre";
    timbreField.Coord_X = 5;
    timbreField.Coord_Y = 26;
    timbreField.Length = 4000;
    timbreField.Width = 250;
    timbreField.TabIndex = 4;
    fieldCollection.Add(timbreField);
    return fieldCollection;
  }

  public int Save(CatalogEntry entry)
  {
    try
    {
      if (entry != null)
        return entry.GetId() == 0 ? this.repository.InsertEntry(entry) : this.repository.UpdateEntry(entry);
      // This throw sits inside the try, so a null entry reaches the caller as "Error al insertar
      // los datos reveladores: No especificó los datos reveladores del documento."
      throw new Exception("No especificó los datos reveladores del documento.");
    }
    catch (Exception ex)
    {
      throw new Exception(string.Format("Error al insertar los datos reveladores: {0}", ex.Message));
    }
  }

  public CatalogEntry FindById(long id)
  {
    try
    {
      return this.repository.GetById(id);
    }
    catch (Exception ex)
    {
      throw new Exception(string.Format("Error al obtener los datos reveladores: {0}", ex.Message));
    }
  }

  public CatalogEntry FindByRow(DataRow row)
  {
    try
    {
      // Errors here carry the same prefix as FindById, so the message does not show which lookup
      // failed.
      return this.repository.MapEntry(row);
    }
    catch (Exception ex)
    {
      throw new Exception(string.Format("Error al obtener los datos reveladores: {0}", ex.Message));
    }
  }

  public void Delete(int id)
  {
    try
    {
      this.repository.CountById(id);
    }
    catch (Exception ex)
    {
      throw new Exception(string.Format("Error al eliminar los datos reveladores: {0}", ex.Message));
    }
  }

  public CLS_SubsetInfo GetOrCreateSubsetInfo()
  {
    try
    {
      CLS_SubSet clsSubSet = new CLS_SubSet();
      CLS_SubsetInfo subsetInfo = clsSubSet.GetSubSetConfiguration(this.bookCode);
      // A stored configuration is returned as found, without being changed.
      if (subsetInfo == null)
      {
        int id = new CLS_Book().GetId(this.bookCode);
        // An id of 0 or less skips creation and leads to the null return at the end.
        if (id > 0)
        {
          subsetInfo = new CLS_SubsetInfo();
          subsetInfo.AllowNew = true;
          subsetInfo.AllowEdit = true;
          subsetInfo.AllowDelete = true;
          subsetInfo.MultiSelect = true;
          subsetInfo.Code = this.bookCode;
          subsetInfo.DisplayEmailButton = false;
          subsetInfo.DisplayExcelButton = true;
          subsetInfo.DisplayPreviewButton = true;
          subsetInfo.SourceId = id;
          subsetInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.Complete;
          subsetInfo.Title = "Auditoria de documentos por carpeta";
          // The id returned by Save is written back, so the caller gets the object with its stored
          // id.
          subsetInfo.Id = clsSubSet.Save(subsetInfo);
          return subsetInfo;
        }
      }
      else
        return subsetInfo;
    }
    catch (Exception ex)
    {
      throw new Exception(string.Format("No se pudo crear el estructura de la Carpeta del documento. Error: {0}", ex.Message));
    }
    // Reached only when no configuration exists and the book id is not positive.
    return null;
  }
}
