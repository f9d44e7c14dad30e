-- The service's tables: one per stored entity, named tbl plus the entity's name in lower case,
-- with a column for each of its plain properties.

create table tblmotivo (
    IdMotivo serial primary key,
    Descripcion text
);
create table tblzona (
    IdZona serial primary key,
    Descripcion text
);
create table tblruta (
    IdRuta serial primary key,
    Descripcion text
);
create table tbltiponegocio (
    IdTipoNegocio serial primary key,
    Descripcion text
);
create table tbltiponota (
    IdTipoNota serial primary key,
    Descripcion text
);
create table tblorigen (
    IdOrigen serial primary key,
    Descripcion text
);
create table tblmsgrupos (
    IdGrupo text primary key,
    Descripcion text
);
create table tblgrupolocal (
    IdGrupo serial primary key,
    Descripcion text
);
create table tblparametrosgeneralesmovil (
    IdParametro serial primary key,
    Tipo text,
    Descripcion text
);
create table tblopcionmovil (
    IdOpcion serial primary key,
    Descripcion text
);
create table tblprogramacioncliente (
    IdProgramacion serial primary key,
    IdCliente text,
    IdVendedor text,
    Fecha timestamp
);
create table tblproductofoto (
    IdProducto text primary key,
    Foto text
);
create table tbllistaprecio (
    IdLista serial primary key,
    Descripcion text
);
create table tbllistaprecioproducto (
    IdTipo serial primary key,
    IdLista integer,
    IdProducto text,
    IdAlmacen integer,
    Precio numeric
);
create table tblproduct (
    IdProducto text primary key,
    Descripcion text,
    Precio numeric
);
create table tblcompany (
    IdEmpresa serial primary key,
    Nombre text,
    Nit text,
    Direccion text
);
create table tbldosificacion (
    IdDosificacion serial primary key,
    NroAutorizacion text,
    Llave text,
    NroFactura bigint,
    FechaLimite timestamp
);
create table tblparametromobil (
    Imei text primary key,
    IdVendedor text,
    IdCodigo integer,
    IdDosificacion integer,
    Estado integer,
    IdAlmacenP integer,
    IdAlmacenV integer,
    Par3 text
);
create table tblvisitamovil (
    IdCodigo serial primary key,
    IdGrupo text,
    IdTipoCiudad text,
    IdTipoNegocio integer,
    IdRuta integer,
    IdZona integer,
    IdDia integer
);
create table tbluserimei (
    Imei text primary key,
    IdUsuario text
);
create table tbluser (
    IdUsuario text primary key,
    Nombre text
);
create table tbluserpath (
    IdRegistro bigserial primary key,
    IdUsuario text,
    Latitud double precision,
    Longitud double precision,
    Fecha timestamp,
    StatusType integer
);
create table tbllogproceso (
    IdLog bigserial primary key,
    Imei text,
    Proceso text,
    Descripcion text,
    Fecha timestamp
);
create table tblclientes (
    IdCliente text primary key,
    Nombre text,
    Direccion text,
    Telefono text,
    IdTipoCliente text,
    IdTablaPrecio text,
    IdSucursal integer,
    Latitud double precision,
    Longitud double precision,
    StatusType integer
);
create table tblclientesdistribucion (
    IdCliente text primary key,
    Nombre text,
    Direccion text,
    Telefono text,
    IdTipoCliente text,
    IdTablaPrecio text,
    IdSucursal integer,
    Latitud double precision,
    Longitud double precision,
    StatusType integer,
    IdGrupoCliente text,
    IdTipoCiudad text,
    IdNegocio integer,
    IdRuta integer,
    IdZona integer
);
create table tblvendedor (
    IdVendedor text primary key,
    Nombre text,
    idSucursal integer
);
create table tblvendedordistribucion (
    IdVendedor text primary key,
    Nombre text,
    idSucursal integer,
    Imei text
);
create table tblclienteventa (
    Nit text primary key,
    RazonSocial text
);
create table tblcustomer (
    IdCustomer serial primary key,
    Nombre text,
    IdVendedor text
);
create table tblpedidomovil (
    IdPedido bigserial primary key,
    IdPedidoServer bigint,
    IdCliente text,
    IdVendedor text,
    IdTransportista text,
    IdAlmacen integer,
    IdDosificacion integer,
    Tipo integer,
    Fecha timestamp,
    Total numeric,
    Anticipo numeric,
    estado integer,
    ControlCode text,
    NroFactura bigint,
    StatusType integer
);
create table tbldetpedidomovil (
    IdDetalle bigserial primary key,
    IdPedido bigint,
    IdProducto text,
    IdTipo integer,
    Cantidad numeric,
    Peso numeric,
    Precio numeric,
    SubTotal numeric,
    StatusType integer
);
create table tblpagocliente (
    IdPago bigserial primary key,
    IdVenta bigint,
    IdCliente text,
    Numero integer,
    Descripcion text,
    Monto numeric,
    Fecha timestamp
);
create table tblordermobile (
    IdPedido bigserial primary key,
    IdCliente text,
    IdUsuario text,
    Fecha timestamp,
    tipoPago text,
    total numeric,
    StatusType integer
);
create table tbldetordermobile (
    IdDetalle bigserial primary key,
    IdPedido bigint,
    IdProducto text,
    Cantidad numeric,
    Precio numeric,
    StatusType integer
);
create table tblpedidofood (
    IdPedido bigserial primary key,
    IdVendedor text,
    IdUsuario text,
    Descripcion text,
    Fecha timestamp,
    Estado integer,
    StatusType integer
);
create table tbldetpedidofood (
    IdDetalle bigserial primary key,
    IdPedido bigint,
    IdProducto integer,
    Cantidad numeric,
    Precio numeric,
    SubTotal numeric,
    Descripcion text,
    StatusType integer
);
create table tblproductlocal (
    IdProducto serial primary key,
    Descripcion text,
    Precio numeric,
    IdGrupo integer,
    Impresora text,
    Estado integer
);
create table tblenviofood (
    IdEnvio bigserial primary key,
    IdPedido bigint,
    IdUsuario text,
    Fecha timestamp,
    Estado integer,
    StatusType integer
);
create table tblfacturalocal (
    IdFactura bigserial primary key,
    NroFactura bigint,
    IdUsuario text,
    Fecha timestamp,
    Total numeric
);
create table tbldetfacturalocal (
    IdDetalle bigserial primary key,
    IdFactura bigint,
    IdProducto integer,
    Cantidad numeric,
    Precio numeric
);
create table tblcobrador (
    idCobrador text primary key,
    Nombre text,
    idGestion integer,
    idSucursal integer
);
create table tblmcobrospendientes (
    idRegistro bigserial primary key,
    idCobrador text,
    apertura timestamp,
    cierre timestamp,
    fecha timestamp,
    saldoInicial numeric,
    cobrado numeric,
    saldoFinal numeric,
    estado integer,
    StatusType integer
);
create table tblcobrospendientes (
    idCobro bigserial primary key,
    idRegistro bigint,
    idCobrador text,
    IdCliente text,
    IdVenta bigint,
    monto numeric,
    fecha timestamp,
    StatusType integer
);
create table tblquasadexcobros (
    IdRegistro bigserial primary key,
    idCobrador text,
    idGestion integer,
    IdCliente text,
    Nombre text,
    IdVenta bigint,
    montoSaldo numeric
);
create table tblquasadexpagos (
    idPago bigserial primary key,
    idCobrador text,
    idGestion integer,
    idSucursal integer,
    IdCliente text,
    monto numeric,
    fecha timestamp
);
create table tblstock (
    IdAlmacen integer,
    IdProducto text,
    Descripcion text,
    stock double precision
);
create table tbltraspaso (
    IdTraspaso bigserial primary key,
    IdEmpresa integer,
    IdVendedor text,
    IdAlmacenOrigen integer,
    IdAlmacenDestino integer,
    Fecha timestamp,
    Descripcion text,
    StatusType integer
);
create table tbldetailtraspaso (
    IdDetalle bigserial primary key,
    IdTraspaso bigint,
    IdEmpresa integer,
    IdProducto text,
    Cantidad numeric
);
create table tblinventariomobil (
    IdInventario bigserial primary key,
    IdVendedor text,
    IdAlmacen integer,
    Fecha timestamp,
    Estado integer,
    StatusType integer
);
create table tbldetinventariomobil (
    IdDetalle bigserial primary key,
    IdRegistro bigint,
    IdProducto text,
    Cantidad numeric,
    Pos1 integer,
    Pos2 integer,
    Pos3 integer,
    Pos4 integer,
    Pos5 integer,
    StatusType integer
);
create table tblcompras (
    IdCompra bigserial primary key,
    IdEmpresa integer,
    IdUsuario integer,
    IdAlmacen integer,
    IdProveedor text,
    Fecha timestamp,
    Total numeric,
    StatusType integer
);
create table tbldetailcompras (
    IdDetalle bigserial primary key,
    IdCompra bigint,
    IdEmpresa integer,
    IdSucursal integer,
    IdProducto text,
    Cantidad numeric,
    Precio numeric
);
create table tblproformas (
    IdProforma bigserial primary key,
    IdEmpresa integer,
    IdVendedor text,
    IdAlmacen integer,
    IdCliente text,
    Fecha timestamp,
    Total numeric,
    StatusType integer
);
create table tbldetproformas (
    IdDetalle bigserial primary key,
    IdProforma bigint,
    IdProducto text,
    Cantidad numeric,
    Precio numeric,
    StatusType integer
);
-- The days of the week (IdRegistro, 0 for Sunday) on which each customer is visited.
create table tblclientediames (
    IdCliente text,
    IdRegistro integer
);
