namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    /// <summary>
    /// Nodos (con su prefijo "nomina:") y atributos (en minúsculas, como se comparan) del complemento de nómina 1.1
    /// que CLS_LoaderDataSet lee del CFDI.
    /// </summary>
    public static class CResources
    {
        public const string Antiguedad = "antiguedad";
        public const string Banco = "banco";
        public const string Clabe = "clabe";
        public const string Clave = "clave";
        public const string Concepto = "concepto";
        public const string Curp = "curp";
        public const string Deduccion = "nomina:Deduccion";
        public const string Deducciones = "nomina:Deducciones";
        public const string Departamento = "departamento";
        public const string Descuento = "descuento";
        public const string Dias = "dias";
        public const string DiasIncapacidad = "diasincapacidad";
        public const string FechaFinalPago = "fechafinalpago";
        public const string FechaInicialPago = "fechainicialpago";
        public const string FechaInicioRelabora = "fechainiciorellaboral";
        public const string FechaPago = "fechapago";
        public const string HorasExtra = "nomina:HorasExtra";
        public const string HorasExtra1 = "horasextra";
        public const string ImporteExento = "importeexento";
        public const string ImporteGravado = "importegravado";
        public const string ImportePagado = "importepagado";
        public const string Incapacidad = "nomina:Incapacidad";
        public const string Incapacidades = "nomina:Incapacidades";
        public const string JubilacionPensionRetiro = "nomina:JubilacionPensionRetiro";
        public const string Nomina1_1 = "nomina:Nomina";
        public const string NumDiasPagados = "numdiaspagados";
        public const string NumEmpleado = "numempleado";
        public const string NumSeguridadSocial = "numseguridadsocial";
        public const string OtroPago = "nomina:OtroPago";
        public const string Percepcion = "nomina:Percepcion";
        public const string Percepciones = "nomina:Percepciones";
        public const string PeriodicidadPago = "periodicidadpago";
        public const string Puesto = "puesto";
        public const string RegistroPatronal = "registropatronal";
        public const string RiesgoPuesto = "riesgopuesto";
        public const string SalarioBaseCotApoor = "salariobasecotapor";
        public const string SalarioDiarioIntegrado = "salariodiariointegrado";
        public const string SeparacionIndemnizacion = "nomina:SeparacionIndemnizacion";
        public const string StackTrace = " StackTrace: ";
        public const string TipoContrato = "tipocontrato";
        public const string TipoDeduccion = "tipodeduccion";
        public const string TipoHoras = "tipohoras";
        public const string TipoIncapacidad = "tipoincapacidad";
        public const string TipoJornada = "tipojornada";
        public const string TipoPercepcion = "tipopercepcion";
        public const string TipoRegimen = "tiporegimen";
        public const string TotalExento = "totalexento";
        public const string TotalGravado = "totalgravado";
        public const string Version = "version";
    }
}
