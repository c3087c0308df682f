Namespace LORVAVEX.PROCNASA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11

    ''' <summary>
    ''' Nombres del catálogo del SAT con que se lee un CFDI: nodos del complemento de comercio exterior 1.0
    ''' (con su prefijo cce:), sus atributos (en minúsculas, como se comparan), las claves y nombres de los
    ''' impuestos, y la tabla y columnas del timbre fiscal digital en el DataSet del comprobante.
    ''' </summary>
    Public NotInheritable Class CatalogoSAT

        Private Sub New()
        End Sub

        Public NotInheritable Class Complemento
            Public Const ComercioExterior10 As String = "cce:ComercioExterior"
        End Class

        Public NotInheritable Class Comprobante
#Region "Nodos del comercio exterior"
            Public Const Domicilio As String = "cce:Domicilio"
            Public Const Propietario As String = "cce:Propietario"
            Public Const Receptor As String = "cce:Receptor"
            Public Const Destinatario As String = "cce:Destinatario"
            Public Const Mercancia As String = "cce:Mercancia"
            Public Const DescipcionEspecifica As String = "cce:DescripcionesEspecificas"
#End Region

#Region "Atributos del comercio exterior"
            Public Const Version As String = "version"
            Public Const MotivoTraslado As String = "motivotraslado"
            Public Const TipoOperacion As String = "tipooperacion"
            Public Const ClaveDePedimento As String = "clavedepedimento"
            Public Const CertificadoOrigen As String = "certificadoorigen"
            Public Const NumCertificadoOrigen As String = "numcertificadoorigen"
            Public Const NumeroExportadorConfiable As String = "numeroexportadorconfiable"
            Public Const Incoterm As String = "incoterm"
            Public Const Subdivision As String = "subdivision"
            Public Const Observaciones As String = "observaciones"
            Public Const TipoCambioUSD As String = "tipocambiousd"
            Public Const TotalUSD As String = "totalusd"
            Public Const CURP As String = "curp"
            Public Const RFC As String = "rfc"
            Public Const Nombre As String = "nombre"
            Public Const NumRegIdTrib As String = "numregidtrib"
            Public Const ResidenciaFiscal As String = "residenciafiscal"
            Public Const Calle As String = "calle"
            Public Const NumeroExterior As String = "numeroexterior"
            Public Const NumeroInterior As String = "numerointerior"
            Public Const Colonia As String = "colonia"
            Public Const Localidad As String = "localidad"
            Public Const Referencia As String = "referencia"
            Public Const Municipio As String = "municipio"
            Public Const Estado As String = "estado"
            Public Const Pais As String = "pais"
            Public Const CodigoPostal As String = "codigopostal"
            Public Const NoIdentificacion As String = "noidentificacion"
            Public Const FraccionArancelaria As String = "fraccionarancelaria"
            Public Const CantidadAduana As String = "cantidadaduana"
            Public Const UnidadAduana As String = "unidadaduana"
            Public Const ValorUnitarioAduana As String = "valorunitarioaduana"
            Public Const ValorDolares As String = "valordolares"
            Public Const Marca As String = "marca"
            Public Const Modelo As String = "modelo"
            Public Const SubModelo As String = "submodelo"
            Public Const NumeroSerie As String = "numeroserie"
#End Region
        End Class

        ''' <summary>Claves del catálogo c_Impuesto y el nombre con que se guarda cada impuesto.</summary>
        Public NotInheritable Class ComprobanteImpuestosTraslado
            Public Const ISR As String = "001"
            Public Const Iva As String = "002"
            Public Const IEPS As String = "003"
            Public Const ISRName As String = "ISR"
            Public Const IVAName As String = "IVA"
            Public Const IEPSName As String = "IEPS"
        End Class

        Public NotInheritable Class ComprobanteImpuestosRetencionLocales
            Public Const ISN As String = "ISN"
        End Class

        Public NotInheritable Class ComprobanteImpuestosTrasladoLocales
            Public Const NETO As String = "NETO"
        End Class

        ''' <summary>Tabla y columnas del timbre fiscal digital en el DataSet que se lee del XML.</summary>
        Public NotInheritable Class ComprobanteTimbreFiscalDigital
            Public Const TFD As String = "TimbreFiscalDigital"
            Public Const TFD_FTIMBRADO As String = "FechaTimbrado"
            Public Const TFD_UUID As String = "UUID"
        End Class

        Public NotInheritable Class Conceptos
            Public Const ConceptosNameTraslado As String = "Traslado"
        End Class

    End Class

End Namespace
