-- Project geodatabase template (DefSimul\geo.mdb): the feature classes and the project tables.
-- The project tables live in the same file as the feature classes: the add-in reads them through
-- the geodatabase (g_oGlobals.sGeoPath, e.g. Tab_Desagues, Tab_PerfilesConfig, TAB_SDO_Defaults), through
-- SQLManager with the Jet connection string g_oGlobals.sConnString / cProjecte.sConStringGeo that names
-- this geo.mdb (TAB_Ramals, TAB_VENTOSAS, TAB_Turnos_Balsas, TAB_Programas_RI, TAB_Goteros, Tab_Tematicos...),
-- and copies them from it (cGlobalsArcMap.ExportTabtoTab, cReporting "SELECT * INTO ... IN 'Reports.mdb'").
--
-- Storage: a .mdb is one SQLite file. Every class or table has OBJECTID INTEGER PRIMARY KEY; a feature
-- class has a SHAPE column holding WKT with Z and M, declared POINT, POLYLINE or POLYGON for its shape type.
-- Column types: INTEGER, SMALLINT (flags), DOUBLE, TEXT (COLLATE NOCASE: text compares without regard to
-- case, as in the host's databases), DATE. Shape_Length / Shape_Area are plain columns of line and polygon
-- classes. Columns are the fields the add-in reads or writes (FindField, DataSet rows, where clauses, SQL).
-- Feature datasets are name prefixes only: GEO\Arcos is table Arcos.

-- arcs of the network; Arcos and Nodos share the fields the network code reads on either
CREATE TABLE Arcos (
    OBJECTID INTEGER PRIMARY KEY,
    TUB_DINT DOUBLE,
    TUB_Rugosidad DOUBLE,
    Q_User DOUBLE,
    SHAPE POLYLINE,
    AGRUPACIO TEXT COLLATE NOCASE,
    CFC INTEGER,
    clave_obra TEXT COLLATE NOCASE,
    Clementtoma INTEGER,
    CONECT TEXT COLLATE NOCASE,
    Construido TEXT COLLATE NOCASE,
    contratista TEXT COLLATE NOCASE,
    DeltaH DOUBLE,
    DeltaN DOUBLE,
    dH DOUBLE,
    DN DOUBLE,
    EMI_IDPAR TEXT COLLATE NOCASE,
    EN_STATUS INTEGER,
    Explotacio TEXT COLLATE NOCASE,
    Hmax DOUBLE,
    HRiego DOUBLE,
    ID INTEGER,
    ID_HID TEXT COLLATE NOCASE,
    ID_PAR TEXT COLLATE NOCASE,
    ID_REG TEXT COLLATE NOCASE,
    ID_Seccion INTEGER,
    IDArc TEXT COLLATE NOCASE,
    IDNode TEXT COLLATE NOCASE,
    IdNodeRES TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    label TEXT COLLATE NOCASE,
    Layer TEXT COLLATE NOCASE,
    Length_3D DOUBLE,
    LMinZanja DOUBLE,
    NFin TEXT COLLATE NOCASE,
    NHidrantesIryda INTEGER,
    NINI TEXT COLLATE NOCASE,
    Nod_PDinamica DOUBLE,
    Nod_PEstatica DOUBLE,
    NOD_SP INTEGER,
    nomRed TEXT COLLATE NOCASE,
    Obra TEXT COLLATE NOCASE,
    OBS TEXT COLLATE NOCASE,
    OffSetXPK DOUBLE,
    OffSetYZ DOUBLE,
    OffSetYZFactor DOUBLE,
    Orden INTEGER,
    pk DOUBLE,
    pk_fin DOUBLE,
    pk_ini DOUBLE,
    PMin DOUBLE,
    PMinH DOUBLE,
    PMinN DOUBLE,
    PN DOUBLE,
    Projecte TEXT COLLATE NOCASE,
    Ramal TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    Rega TEXT COLLATE NOCASE,
    S_T TEXT COLLATE NOCASE,
    SUB_RED TEXT COLLATE NOCASE,
    sysArcoFijo TEXT COLLATE NOCASE,
    TAG TEXT COLLATE NOCASE,
    TIPO TEXT COLLATE NOCASE,
    TIPUS TEXT COLLATE NOCASE,
    TUB_Coste DOUBLE,
    TUB_MATERIAL TEXT COLLATE NOCASE,
    TUB_PDinamica DOUBLE,
    TUB_PerContinuas DOUBLE,
    TUB_PerSingulares DOUBLE,
    TUB_Pertotales DOUBLE,
    TUB_PEstatica DOUBLE,
    TUB_Q DOUBLE,
    TUB_Velocidad DOUBLE,
    turno INTEGER,
    TurnosInNodes TEXT COLLATE NOCASE,
    UnionCambioArcoTramoRed TEXT COLLATE NOCASE,
    Vmax DOUBLE,
    VMin DOUBLE,
    X DOUBLE,
    Y DOUBLE,
    Z DOUBLE,
    Zanja TEXT COLLATE NOCASE,
    Shape_Length DOUBLE
);

-- nodes of the network; see Arcos
CREATE TABLE Nodos (
    OBJECTID INTEGER PRIMARY KEY,
    iNodeId INTEGER,
    TipusNodeId INTEGER,
    Q_user DOUBLE,
    Sector INTEGER,
    SHAPE POINT,
    AGRUPACIO TEXT COLLATE NOCASE,
    CFC INTEGER,
    clave_obra TEXT COLLATE NOCASE,
    Clementtoma INTEGER,
    CONECT TEXT COLLATE NOCASE,
    Construido TEXT COLLATE NOCASE,
    contratista TEXT COLLATE NOCASE,
    DeltaH DOUBLE,
    DeltaN DOUBLE,
    dH DOUBLE,
    DN DOUBLE,
    EMI_IDPAR TEXT COLLATE NOCASE,
    EN_STATUS INTEGER,
    Explotacio TEXT COLLATE NOCASE,
    FlagNode INTEGER,
    Hmax DOUBLE,
    HRiego DOUBLE,
    ID INTEGER,
    ID_HID TEXT COLLATE NOCASE,
    ID_PAR TEXT COLLATE NOCASE,
    ID_REG TEXT COLLATE NOCASE,
    IDArc TEXT COLLATE NOCASE,
    IDNode TEXT COLLATE NOCASE,
    IdNodeRES TEXT COLLATE NOCASE,
    idRamalGen INTEGER,
    IDRamal INTEGER,
    label TEXT COLLATE NOCASE,
    Layer TEXT COLLATE NOCASE,
    Length_3D DOUBLE,
    LMinZanja DOUBLE,
    NFin TEXT COLLATE NOCASE,
    NHidrantesIryda INTEGER,
    NINI TEXT COLLATE NOCASE,
    Nod_PDinamica DOUBLE,
    Nod_PEstatica DOUBLE,
    NOD_SP INTEGER,
    nomRed TEXT COLLATE NOCASE,
    Obra TEXT COLLATE NOCASE,
    OBS TEXT COLLATE NOCASE,
    OffSetXPK DOUBLE,
    OffSetYZ DOUBLE,
    OffSetYZFactor DOUBLE,
    Orden INTEGER,
    pk DOUBLE,
    pk_fin DOUBLE,
    pk_ini DOUBLE,
    PMin DOUBLE,
    PMinH DOUBLE,
    PMinN DOUBLE,
    PN DOUBLE,
    Projecte TEXT COLLATE NOCASE,
    Ramal TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    Rega TEXT COLLATE NOCASE,
    S_T TEXT COLLATE NOCASE,
    SUB_RED TEXT COLLATE NOCASE,
    sysArcoFijo TEXT COLLATE NOCASE,
    TAG TEXT COLLATE NOCASE,
    TIPO TEXT COLLATE NOCASE,
    TIPUS TEXT COLLATE NOCASE,
    TIPUS_RED TEXT COLLATE NOCASE,
    TUB_Coste DOUBLE,
    TUB_MATERIAL TEXT COLLATE NOCASE,
    TUB_PDinamica DOUBLE,
    TUB_PerContinuas DOUBLE,
    TUB_PerSingulares DOUBLE,
    TUB_Pertotales DOUBLE,
    TUB_PEstatica DOUBLE,
    TUB_Q DOUBLE,
    TUB_Velocidad DOUBLE,
    turno INTEGER,
    TurnosInNodes TEXT COLLATE NOCASE,
    UnionCambioArcoTramoRed TEXT COLLATE NOCASE,
    Vmax DOUBLE,
    VMin DOUBLE,
    X DOUBLE,
    Y DOUBLE,
    Z DOUBLE,
    Zanja TEXT COLLATE NOCASE
);

CREATE TABLE Ejes_ZM (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POLYLINE,
    Agrupacio TEXT COLLATE NOCASE,
    clave_obra TEXT COLLATE NOCASE,
    contratista TEXT COLLATE NOCASE,
    ID INTEGER,
    IDArc TEXT COLLATE NOCASE,
    IDNode TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    idramalglobal TEXT COLLATE NOCASE,
    Length_3d DOUBLE,
    NFIN TEXT COLLATE NOCASE,
    NINI TEXT COLLATE NOCASE,
    obra TEXT COLLATE NOCASE,
    pk DOUBLE,
    projecte TEXT COLLATE NOCASE,
    Ramal TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    Tipus TEXT COLLATE NOCASE,
    TUB_Coste DOUBLE,
    TUB_MATERIAL TEXT COLLATE NOCASE,
    X DOUBLE,
    Y DOUBLE,
    Z DOUBLE,
    Shape_Length DOUBLE
);

CREATE TABLE Perfiles_Lin (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POLYLINE,
    DN DOUBLE,
    ID INTEGER,
    IDArc TEXT COLLATE NOCASE,
    IDNode TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    label TEXT COLLATE NOCASE,
    Layer TEXT COLLATE NOCASE,
    OBS TEXT COLLATE NOCASE,
    OffSetXPK DOUBLE,
    OffSetYZ DOUBLE,
    OffSetYZFactor DOUBLE,
    pk DOUBLE,
    PN DOUBLE,
    Ramal TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    TAG TEXT COLLATE NOCASE,
    TIPO TEXT COLLATE NOCASE,
    x DOUBLE,
    y DOUBLE,
    Z DOUBLE,
    Shape_Length DOUBLE
);

CREATE TABLE Perfiles_PT (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POINT,
    DN TEXT COLLATE NOCASE,
    ID INTEGER,
    ID_PerfilPT INTEGER,
    IDArc TEXT COLLATE NOCASE,
    IDNode TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    label TEXT COLLATE NOCASE,
    Layer TEXT COLLATE NOCASE,
    OBS TEXT COLLATE NOCASE,
    OffSetXPK DOUBLE,
    OffSetYZ DOUBLE,
    OffSetYZFactor DOUBLE,
    pk DOUBLE,
    PN DOUBLE,
    PROP1 TEXT COLLATE NOCASE,
    PROP2 TEXT COLLATE NOCASE,
    Ramal TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    TAG TEXT COLLATE NOCASE,
    TIPO TEXT COLLATE NOCASE,
    X DOUBLE,
    Y DOUBLE,
    Z DOUBLE
);

CREATE TABLE Ventosas (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POINT,
    BH DOUBLE,
    DN TEXT COLLATE NOCASE,
    F DOUBLE,
    ID INTEGER,
    ID_PerfilPT INTEGER,
    IDArc TEXT COLLATE NOCASE,
    IDEstacion INTEGER,
    IDNode TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    label TEXT COLLATE NOCASE,
    Layer TEXT COLLATE NOCASE,
    m1 DOUBLE,
    m2 DOUBLE,
    mMax DOUBLE,
    OBS TEXT COLLATE NOCASE,
    OffSetXPK DOUBLE,
    OffSetYZ DOUBLE,
    OffSetYZFactor DOUBLE,
    pk DOUBLE,
    PN DOUBLE,
    PROP1 TEXT COLLATE NOCASE,
    PROP2 TEXT COLLATE NOCASE,
    PROP3 TEXT COLLATE NOCASE,
    PROP4 TEXT COLLATE NOCASE,
    Qls DOUBLE,
    Qm3h DOUBLE,
    Ramal TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    TAG TEXT COLLATE NOCASE,
    Tag_Obra TEXT COLLATE NOCASE,
    TIPO TEXT COLLATE NOCASE,
    TIPUS TEXT COLLATE NOCASE,
    Tub_Dint DOUBLE,
    Tub_HW DOUBLE,
    X DOUBLE,
    Y DOUBLE,
    Z DOUBLE
);

CREATE TABLE Desagues (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POINT,
    DN DOUBLE,
    ID INTEGER,
    ID_PerfilPT INTEGER,
    IDArc TEXT COLLATE NOCASE,
    IDEstacion INTEGER,
    IDNode TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    label TEXT COLLATE NOCASE,
    Layer TEXT COLLATE NOCASE,
    obs TEXT COLLATE NOCASE,
    OffSetXPK DOUBLE,
    OffSetYZ DOUBLE,
    OffSetYZFactor DOUBLE,
    pk DOUBLE,
    PN DOUBLE,
    PROP1 TEXT COLLATE NOCASE,
    PROP2 TEXT COLLATE NOCASE,
    PROP3 TEXT COLLATE NOCASE,
    PROP4 TEXT COLLATE NOCASE,
    Ramal TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    TAG TEXT COLLATE NOCASE,
    Tag_Obra TEXT COLLATE NOCASE,
    TIPO TEXT COLLATE NOCASE,
    X DOUBLE,
    Y DOUBLE,
    Z DOUBLE
);

CREATE TABLE MacizosV (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POINT,
    ang1 DOUBLE,
    ang2 DOUBLE,
    angMax DOUBLE,
    DN DOUBLE,
    F DOUBLE,
    ID INTEGER,
    ID_PerfilPT INTEGER,
    IDArc TEXT COLLATE NOCASE,
    IDNode TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    label TEXT COLLATE NOCASE,
    Layer TEXT COLLATE NOCASE,
    m1 DOUBLE,
    m2 DOUBLE,
    mMax DOUBLE,
    obs TEXT COLLATE NOCASE,
    OffSetXPK DOUBLE,
    OffSetYZ DOUBLE,
    OffSetYZFactor DOUBLE,
    P DOUBLE,
    pk DOUBLE,
    PN DOUBLE,
    PROP1 TEXT COLLATE NOCASE,
    PROP2 TEXT COLLATE NOCASE,
    PROP3 TEXT COLLATE NOCASE,
    PROP4 TEXT COLLATE NOCASE,
    Ramal TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    TAG TEXT COLLATE NOCASE,
    TIPO TEXT COLLATE NOCASE,
    TipoMacizo TEXT COLLATE NOCASE,
    Tub_Ref TEXT COLLATE NOCASE,
    Vol DOUBLE,
    X DOUBLE,
    Y DOUBLE,
    Z DOUBLE
);

CREATE TABLE ElementosGenericos (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POINT,
    DN DOUBLE,
    ID INTEGER,
    ID_PerfilPT INTEGER,
    IDArc TEXT COLLATE NOCASE,
    IDEstacion INTEGER,
    IDNode TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    label TEXT COLLATE NOCASE,
    Layer TEXT COLLATE NOCASE,
    obs TEXT COLLATE NOCASE,
    OffSetXPK DOUBLE,
    OffSetYZ DOUBLE,
    OffSetYZFactor DOUBLE,
    pk DOUBLE,
    PN DOUBLE,
    PROP1 TEXT COLLATE NOCASE,
    PROP2 TEXT COLLATE NOCASE,
    PROP3 TEXT COLLATE NOCASE,
    PROP4 TEXT COLLATE NOCASE,
    Ramal TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    TAG TEXT COLLATE NOCASE,
    Tag_Obra TEXT COLLATE NOCASE,
    TIPO TEXT COLLATE NOCASE,
    X DOUBLE,
    Y DOUBLE,
    Z DOUBLE
);

CREATE TABLE Estaciones (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POINT,
    contratista TEXT COLLATE NOCASE,
    ID INTEGER,
    ID_PerfilPT INTEGER,
    IDArc TEXT COLLATE NOCASE,
    IDFuncion TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    NEquips TEXT COLLATE NOCASE,
    obra TEXT COLLATE NOCASE,
    Orden INTEGER,
    pk DOUBLE,
    projecte TEXT COLLATE NOCASE,
    Ramal TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    sguid TEXT COLLATE NOCASE,
    TAG TEXT COLLATE NOCASE,
    tag_obra TEXT COLLATE NOCASE,
    X DOUBLE,
    Y DOUBLE,
    z DOUBLE
);

CREATE TABLE Hidrantes (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POINT,
    AGRUPACIO TEXT COLLATE NOCASE,
    dH DOUBLE,
    EXPLOTACIO TEXT COLLATE NOCASE,
    ID_HID TEXT COLLATE NOCASE,
    IDNode TEXT COLLATE NOCASE,
    nomred TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    sguid TEXT COLLATE NOCASE,
    TAG TEXT COLLATE NOCASE,
    TIPUS TEXT COLLATE NOCASE,
    -- read by cHidrantes (the hydrant list of the SDO build)
    contratista TEXT COLLATE NOCASE,
    executat TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    NTomas INTEGER,
    obra TEXT COLLATE NOCASE,
    obs TEXT COLLATE NOCASE,
    pk DOUBLE,
    projecte TEXT COLLATE NOCASE,
    Ramal TEXT COLLATE NOCASE
);

CREATE TABLE Parcelas (
    OBJECTID INTEGER PRIMARY KEY,
    ID_ARQUETA TEXT COLLATE NOCASE,
    AREA_NETA DOUBLE,
    SHAPE POLYGON,
    AGRUPACIO TEXT COLLATE NOCASE,
    CFC INTEGER,
    Clementtoma INTEGER,
    CONECT TEXT COLLATE NOCASE,
    Construido TEXT COLLATE NOCASE,
    contratista TEXT COLLATE NOCASE,
    DeltaH DOUBLE,
    DeltaN DOUBLE,
    dH DOUBLE,
    EMI_IDPAR TEXT COLLATE NOCASE,
    EN_STATUS INTEGER,
    Explotacio TEXT COLLATE NOCASE,
    ExplotacioColgant TEXT COLLATE NOCASE,
    Hmax DOUBLE,
    HRiego DOUBLE,
    ID_HID TEXT COLLATE NOCASE,
    ID_PAR TEXT COLLATE NOCASE,
    ID_REG TEXT COLLATE NOCASE,
    IDArc TEXT COLLATE NOCASE,
    IDNode TEXT COLLATE NOCASE,
    IdNodeRES TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    Layer TEXT COLLATE NOCASE,
    Length_3D DOUBLE,
    LMinZanja DOUBLE,
    NFin TEXT COLLATE NOCASE,
    NHID INTEGER,
    NHidrantesIryda INTEGER,
    NINI TEXT COLLATE NOCASE,
    nomRed TEXT COLLATE NOCASE,
    NPARCELA TEXT COLLATE NOCASE,
    Orden INTEGER,
    pk DOUBLE,
    pk_fin DOUBLE,
    pk_ini DOUBLE,
    PMin DOUBLE,
    PMinH DOUBLE,
    PMinN DOUBLE,
    Ramal TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    Rega TEXT COLLATE NOCASE,
    SDO_Contratistas TEXT COLLATE NOCASE,
    S_T TEXT COLLATE NOCASE,
    SUB_RED TEXT COLLATE NOCASE,
    sysArcoFijo TEXT COLLATE NOCASE,
    TIPUS TEXT COLLATE NOCASE,
    TUB_Coste DOUBLE,
    turno INTEGER,
    TurnosInNodes TEXT COLLATE NOCASE,
    Vmax DOUBLE,
    VMin DOUBLE,
    X DOUBLE,
    Y DOUBLE,
    Z DOUBLE,
    Zanja TEXT COLLATE NOCASE,
    Shape_Length DOUBLE,
    Shape_Area DOUBLE
);

CREATE TABLE Incultivables (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POLYGON,
    ID_HID TEXT COLLATE NOCASE,
    ID_PAR TEXT COLLATE NOCASE,
    ID_REG TEXT COLLATE NOCASE,
    IDNode TEXT COLLATE NOCASE,
    nomred TEXT COLLATE NOCASE,
    PMIN DOUBLE,
    RED TEXT COLLATE NOCASE,
    X DOUBLE,
    Y DOUBLE,
    Z DOUBLE,
    Shape_Length DOUBLE,
    Shape_Area DOUBLE
);

CREATE TABLE pk (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POINT,
    Agrupacion TEXT COLLATE NOCASE,
    Area_neta DOUBLE,
    clave_aux TEXT COLLATE NOCASE,
    clave_obra TEXT COLLATE NOCASE,
    contratista TEXT COLLATE NOCASE,
    DN DOUBLE,
    Explotacion TEXT COLLATE NOCASE,
    fecha_import DATE,
    IDRamal INTEGER,
    label TEXT COLLATE NOCASE,
    obra TEXT COLLATE NOCASE,
    Obs TEXT COLLATE NOCASE,
    pk DOUBLE,
    PN DOUBLE,
    projecte TEXT COLLATE NOCASE,
    Prop2 TEXT COLLATE NOCASE,
    Prop3 TEXT COLLATE NOCASE,
    Prop4 TEXT COLLATE NOCASE,
    publicar TEXT COLLATE NOCASE,
    Ramal TEXT COLLATE NOCASE,
    ramal_explotacio TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    SIT_ID TEXT COLLATE NOCASE,
    SIT_Link TEXT COLLATE NOCASE,
    SIT_Nom TEXT COLLATE NOCASE,
    SIT_Rega TEXT COLLATE NOCASE,
    SIT_Tel TEXT COLLATE NOCASE,
    Tipo TEXT COLLATE NOCASE,
    Tipus TEXT COLLATE NOCASE
);

CREATE TABLE Recintos (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POLYGON,
    ID_HID TEXT COLLATE NOCASE,
    IDNode TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    TAG TEXT COLLATE NOCASE,
    Shape_Length DOUBLE,
    Shape_Area DOUBLE
);

CREATE TABLE Seccionamientos (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POINT,
    DN DOUBLE,
    ID INTEGER,
    ID_PerfilPT INTEGER,
    IDArc TEXT COLLATE NOCASE,
    IDEstacion INTEGER,
    IDNode TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    label TEXT COLLATE NOCASE,
    Layer TEXT COLLATE NOCASE,
    OBS TEXT COLLATE NOCASE,
    OffSetXPK DOUBLE,
    OffSetYZ DOUBLE,
    OffSetYZFactor DOUBLE,
    pk DOUBLE,
    PN DOUBLE,
    PROP1 TEXT COLLATE NOCASE,
    PROP2 TEXT COLLATE NOCASE,
    PROP3 TEXT COLLATE NOCASE,
    PROP4 TEXT COLLATE NOCASE,
    Ramal TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    TAG TEXT COLLATE NOCASE,
    Tag_Obra TEXT COLLATE NOCASE,
    TIPO TEXT COLLATE NOCASE,
    X DOUBLE,
    Y DOUBLE,
    Z DOUBLE
);

CREATE TABLE Equips_Seccionaments (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POINT,
    act_nserie TEXT COLLATE NOCASE,
    bh1 TEXT COLLATE NOCASE,
    bh2 TEXT COLLATE NOCASE,
    bp TEXT COLLATE NOCASE,
    bp_carr TEXT COLLATE NOCASE,
    bp_carr_dn DOUBLE,
    bp_carr_fab TEXT COLLATE NOCASE,
    bp_carr_pn DOUBLE,
    bp_dn DOUBLE,
    bp_fab TEXT COLLATE NOCASE,
    bp_pn DOUBLE,
    carr TEXT COLLATE NOCASE,
    carr_dn DOUBLE,
    carr_fab TEXT COLLATE NOCASE,
    carr_pn DOUBLE,
    clave_obra TEXT COLLATE NOCASE,
    contratista TEXT COLLATE NOCASE,
    des TEXT COLLATE NOCASE,
    des_rac TEXT COLLATE NOCASE,
    des_rac_dn DOUBLE,
    des_rac_pn DOUBLE,
    des_vc_dn DOUBLE,
    des_vc_fab TEXT COLLATE NOCASE,
    des_vc_pn DOUBLE,
    fecha_import DATE,
    fil TEXT COLLATE NOCASE,
    fil_dn DOUBLE,
    fil_fab TEXT COLLATE NOCASE,
    fil_pn DOUBLE,
    fil_tipus TEXT COLLATE NOCASE,
    idEstacion INTEGER,
    idramal INTEGER,
    obra TEXT COLLATE NOCASE,
    pcat DOUBLE,
    pic1 TEXT COLLATE NOCASE,
    pic1_vtall_dn DOUBLE,
    pic1_vtall_pn DOUBLE,
    pic1_vtall_tipus TEXT COLLATE NOCASE,
    pic2 TEXT COLLATE NOCASE,
    pic2_vtall_dn DOUBLE,
    pic2_vtall_pn DOUBLE,
    pic2_vtall_tipus TEXT COLLATE NOCASE,
    pk DOUBLE,
    projecte TEXT COLLATE NOCASE,
    publicar TEXT COLLATE NOCASE,
    ramal TEXT COLLATE NOCASE,
    ramal_explotacio TEXT COLLATE NOCASE,
    red TEXT COLLATE NOCASE,
    sguidestacio TEXT COLLATE NOCASE,
    tag TEXT COLLATE NOCASE,
    tag_Obra TEXT COLLATE NOCASE,
    vc_actua TEXT COLLATE NOCASE,
    vc_dn DOUBLE,
    vc_fab TEXT COLLATE NOCASE,
    vc_indica TEXT COLLATE NOCASE,
    vc_pn DOUBLE,
    vc_tipus TEXT COLLATE NOCASE,
    vrp TEXT COLLATE NOCASE,
    vrp_dn DOUBLE,
    vrp_fab TEXT COLLATE NOCASE,
    vrp_fcp TEXT COLLATE NOCASE,
    vrp_fcp_dn DOUBLE,
    vrp_fcp_fab TEXT COLLATE NOCASE,
    vrp_fcp_pn DOUBLE,
    vrp_fcp_tipus TEXT COLLATE NOCASE,
    vrp_fcp_vb TEXT COLLATE NOCASE,
    vrp_fcp_vb_dn DOUBLE,
    vrp_fcp_vb_pn DOUBLE,
    vrp_pn DOUBLE,
    vrp_vall TEXT COLLATE NOCASE,
    vrp_vall_dn DOUBLE,
    vrp_vall_fab TEXT COLLATE NOCASE,
    vrp_vall_pn DOUBLE,
    vv1 TEXT COLLATE NOCASE,
    vv1_dn DOUBLE,
    vv1_fab TEXT COLLATE NOCASE,
    vv1_pn DOUBLE,
    vv2 TEXT COLLATE NOCASE,
    vv2_dn DOUBLE,
    vv2_fab TEXT COLLATE NOCASE,
    vv2_pn DOUBLE
);

CREATE TABLE Ejes_Acometidas (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POLYLINE,
    AGRUPACIO TEXT COLLATE NOCASE,
    Explotacio TEXT COLLATE NOCASE,
    IDNode TEXT COLLATE NOCASE,
    Layer TEXT COLLATE NOCASE,
    NFIN TEXT COLLATE NOCASE,
    NINI TEXT COLLATE NOCASE,
    Red TEXT COLLATE NOCASE,
    Rega TEXT COLLATE NOCASE,
    TUB_Coste DOUBLE,
    Shape_Length DOUBLE
);

CREATE TABLE Ejes_3rias (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POLYLINE,
    AGRUPACIO TEXT COLLATE NOCASE,
    Explotacio TEXT COLLATE NOCASE,
    Layer TEXT COLLATE NOCASE,
    NFIN TEXT COLLATE NOCASE,
    Red TEXT COLLATE NOCASE,
    Rega TEXT COLLATE NOCASE,
    Shape_Length DOUBLE
);

CREATE TABLE PerfilesTrans (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POLYLINE,
    AnchorPerfilX DOUBLE,
    AnchorPerfilY DOUBLE,
    AnchorPlantaX DOUBLE,
    AnchorPlantaY DOUBLE,
    ComputaV SMALLINT,
    DNExt DOUBLE,
    dPK DOUBLE,
    ID_Seccion INTEGER,
    IDMaterial INTEGER,
    IDRamal INTEGER,
    IndexCamada INTEGER,
    Orden INTEGER,
    pk DOUBLE,
    Ramal TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    SExcavacion DOUBLE,
    SRelleno DOUBLE,
    VolExcavacion DOUBLE,
    VolExcavacionOr DOUBLE,
    VolRelleno DOUBLE,
    VolRellenoOr DOUBLE,
    Z DOUBLE,
    ZMax DOUBLE,
    ZMin DOUBLE,
    Shape_Length DOUBLE
);

CREATE TABLE PerfilesTrans_pt (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POINT,
    AnchorPerfilX DOUBLE,
    AnchorPerfilY DOUBLE,
    AnchorPlantaX DOUBLE,
    AnchorPlantaY DOUBLE,
    ComputaV SMALLINT,
    DNExt DOUBLE,
    dPK DOUBLE,
    ID_Seccion INTEGER,
    IDMaterial INTEGER,
    IDRamal INTEGER,
    IndexCamada INTEGER,
    Orden INTEGER,
    pk DOUBLE,
    Ramal TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    SExcavacion DOUBLE,
    SRelleno DOUBLE,
    VolExcavacion DOUBLE,
    VolExcavacionOr DOUBLE,
    VolRelleno DOUBLE,
    VolRellenoOr DOUBLE,
    Z DOUBLE,
    ZMax DOUBLE,
    ZMin DOUBLE
);

CREATE TABLE ParqueSolar (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POLYGON,
    angle DOUBLE,
    aspect DOUBLE,
    bUsaQMes SMALLINT,
    EFMotor DOUBLE,
    getOptimalAngles SMALLINT,
    HMano DOUBLE,
    lat DOUBLE,
    lon DOUBLE,
    loss DOUBLE,
    NumPlacas INTEGER,
    peakpowerPlaca DOUBLE,
    peakpowerTotal DOUBLE,
    QMax DOUBLE,
    ratio DOUBLE,
    RED TEXT COLLATE NOCASE,
    Shape_Length DOUBLE,
    Shape_Area DOUBLE
);

CREATE TABLE Puntos_Z (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POINT,
    AGRUPACIO TEXT COLLATE NOCASE,
    dH DOUBLE,
    EXPLOTACIO TEXT COLLATE NOCASE,
    ID_HID TEXT COLLATE NOCASE,
    ID_PAR TEXT COLLATE NOCASE,
    ID_REG TEXT COLLATE NOCASE,
    IDNode TEXT COLLATE NOCASE,
    nomred TEXT COLLATE NOCASE,
    PMIN DOUBLE,
    RED TEXT COLLATE NOCASE,
    TIPUS TEXT COLLATE NOCASE,
    X DOUBLE,
    Y DOUBLE,
    Z DOUBLE
);

CREATE TABLE Tomas_Lin (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POINT,
    AGRUPACIO TEXT COLLATE NOCASE,
    ColocaToma TEXT COLLATE NOCASE,
    contratista TEXT COLLATE NOCASE,
    dH DOUBLE,
    dH3ria DOUBLE,
    DNForzado DOUBLE,
    DToma TEXT COLLATE NOCASE,
    dZ3ria DOUBLE,
    EXPLOTACIO TEXT COLLATE NOCASE,
    ID_HID TEXT COLLATE NOCASE,
    IDNode TEXT COLLATE NOCASE,
    idSiglaToma TEXT COLLATE NOCASE,
    Instalada TEXT COLLATE NOCASE,
    nomred TEXT COLLATE NOCASE,
    PDinHid DOUBLE,
    Perico_VV TEXT COLLATE NOCASE,
    PEstHid DOUBLE,
    PReqToma DOUBLE,
    PServToma DOUBLE,
    PTarado DOUBLE,
    Q_ls DOUBLE,
    Q_m3h DOUBLE,
    Q_Max DOUBLE,
    Q_Min DOUBLE,
    RED TEXT COLLATE NOCASE,
    RelPDinPTarat DOUBLE,
    RelPEstPTarat DOUBLE,
    TAG_NExplot TEXT COLLATE NOCASE,
    terciaria TEXT COLLATE NOCASE,
    TIPUS TEXT COLLATE NOCASE,
    V_PORT TEXT COLLATE NOCASE,
    VALV_AGULLA TEXT COLLATE NOCASE
);

CREATE TABLE Zanjas_Int (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POLYGON,
    RED TEXT COLLATE NOCASE,
    Shape_Length DOUBLE,
    Shape_Area DOUBLE
);

-- filled by ActualizaTabla_Arcos_T (not written yet); input of the trench tool
CREATE TABLE Arcos_T (
    OBJECTID INTEGER PRIMARY KEY,
    SHAPE POLYLINE,
    Shape_Length DOUBLE
);

-- one row per network (nomRed); columns from the project code that reads it with the network classes
CREATE TABLE Meta (
    OBJECTID INTEGER PRIMARY KEY,
    Tipo_red INTEGER,
    AGRUPACIO TEXT COLLATE NOCASE,
    CFC INTEGER,
    Clementtoma INTEGER,
    CONECT TEXT COLLATE NOCASE,
    Construido TEXT COLLATE NOCASE,
    contratista TEXT COLLATE NOCASE,
    DeltaH DOUBLE,
    DeltaN DOUBLE,
    EMI_IDPAR TEXT COLLATE NOCASE,
    EN_STATUS INTEGER,
    EXPLOTACIO TEXT COLLATE NOCASE,
    Hmax DOUBLE,
    HRiego DOUBLE,
    ID_PAR TEXT COLLATE NOCASE,
    IDArc TEXT COLLATE NOCASE,
    IDNode TEXT COLLATE NOCASE,
    IdNodeRES TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    Length_3D DOUBLE,
    LMinZanja DOUBLE,
    NFin TEXT COLLATE NOCASE,
    NHidrantesIryda INTEGER,
    NINI TEXT COLLATE NOCASE,
    nomRed TEXT COLLATE NOCASE,
    Orden INTEGER,
    pk DOUBLE,
    pk_fin DOUBLE,
    pk_ini DOUBLE,
    PMin DOUBLE,
    PMinH DOUBLE,
    PMinN DOUBLE,
    Ramal TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    SUB_RED TEXT COLLATE NOCASE,
    sysArcoFijo TEXT COLLATE NOCASE,
    TIPUS TEXT COLLATE NOCASE,
    TUB_Coste DOUBLE,
    turno INTEGER,
    TurnosInNodes TEXT COLLATE NOCASE,
    Vmax DOUBLE,
    VMin DOUBLE,
    X DOUBLE,
    Y DOUBLE,
    Z DOUBLE,
    Zanja TEXT COLLATE NOCASE
);

-- columns named after cMetaGeneral members (sHeadLossFormula, bUse3DLength)
CREATE TABLE MetaGeneral (
    OBJECTID INTEGER PRIMARY KEY,
    HeadLossFormula TEXT COLLATE NOCASE,
    Use3DLength SMALLINT,
    nomred TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE
);

-- columns named after cPatronesReg members
CREATE TABLE Patrones_Reg (
    OBJECTID INTEGER PRIMARY KEY,
    ID_REG TEXT COLLATE NOCASE,
    ID_HID TEXT COLLATE NOCASE,
    ID_DOT TEXT COLLATE NOCASE,
    Tipo TEXT COLLATE NOCASE,
    IncArea DOUBLE,
    PercPerdPar DOUBLE,
    PEmisor DOUBLE,
    HEmisor DOUBLE,
    PerdFiltroCP DOUBLE,
    PerdVHV DOUBLE,
    HReserva DOUBLE,
    PerdFiltro DOUBLE,
    ErrTopo DOUBLE,
    QCoberturaTotal DOUBLE,
    CFC DOUBLE,
    HRiego DOUBLE,
    DRiego DOUBLE,
    Mes INTEGER,
    nomred TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE
);

-- columns named after the readers of cDotaciones, cTab_VariacionP, cTab_Emisores, cPiezasEspeciales
CREATE TABLE TAB_Dotaciones (
    OBJECTID INTEGER PRIMARY KEY,
    ID_HID TEXT COLLATE NOCASE,
    M1 DOUBLE, M2 DOUBLE, M3 DOUBLE, M4 DOUBLE, M5 DOUBLE, M6 DOUBLE,
    M7 DOUBLE, M8 DOUBLE, M9 DOUBLE, M10 DOUBLE, M11 DOUBLE, M12 DOUBLE
);

CREATE TABLE TAB_VariacionP (
    OBJECTID INTEGER PRIMARY KEY,
    RED TEXT COLLATE NOCASE,
    NTomasMin INTEGER,
    NTomasMax INTEGER,
    Factor DOUBLE
);

CREATE TABLE TAB_Emisores (
    OBJECTID INTEGER PRIMARY KEY,
    ID TEXT COLLATE NOCASE,
    Modelo TEXT COLLATE NOCASE,
    QnLH DOUBLE,
    C DOUBLE,
    Exp DOUBLE
);

CREATE TABLE PiezasEspeciales (
    OBJECTID INTEGER PRIMARY KEY,
    RED TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    IDArc TEXT COLLATE NOCASE,
    IDNode TEXT COLLATE NOCASE,
    Tipo TEXT COLLATE NOCASE,
    PK DOUBLE,
    X DOUBLE,
    Y DOUBLE
);

-- columns named after cNodosRed members
CREATE TABLE Nodos_Red (
    OBJECTID INTEGER PRIMARY KEY,
    IDNode TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    Q DOUBLE,
    nomred TEXT COLLATE NOCASE
);

-- pump curves: CURVA_ID as TAB_NOD_EQUIPS uses it
CREATE TABLE TAB_CURVAS (
    OBJECTID INTEGER PRIMARY KEY,
    CURVA_ID INTEGER,
    NOM TEXT COLLATE NOCASE,
    nomred TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE
);

-- pump curve points
CREATE TABLE TAB_CURVAS_XY (
    OBJECTID INTEGER PRIMARY KEY,
    CURVA_ID INTEGER,
    X DOUBLE,
    Y DOUBLE,
    nomred TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE
);

CREATE TABLE TAB_GS (
    OBJECTID INTEGER PRIMARY KEY,
    RED TEXT COLLATE NOCASE,
    nomred TEXT COLLATE NOCASE
);

CREATE TABLE TAB_HIDRANTES (
    OBJECTID INTEGER PRIMARY KEY,
    Tipo2 TEXT COLLATE NOCASE,
    DN_CUELLO TEXT COLLATE NOCASE,
    Q_Min DOUBLE,
    Q_Max DOUBLE,
    Precio DOUBLE,
    nomred TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE
);

-- columns named after cTab_Tomas members (DToma) plus the catalogue flows
CREATE TABLE TAB_TOMAS (
    OBJECTID INTEGER PRIMARY KEY,
    DToma TEXT COLLATE NOCASE,
    Q_Min DOUBLE,
    Q_Max DOUBLE,
    Precio DOUBLE,
    nomred TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE
);

CREATE TABLE TAB_TUBERIAS (
    OBJECTID INTEGER PRIMARY KEY,
    Coste DOUBLE,
    Dext DOUBLE,
    Dint DOUBLE,
    DN DOUBLE,
    Espesor DOUBLE,
    Material TEXT COLLATE NOCASE,
    nomred TEXT COLLATE NOCASE,
    ORDEN INTEGER,
    Peso DOUBLE,
    PMaxima DOUBLE,
    PN DOUBLE,
    PTrabajo DOUBLE,
    RED TEXT COLLATE NOCASE,
    Referencia TEXT COLLATE NOCASE,
    Rugosidad DOUBLE,
    Utilisar SMALLINT
);

CREATE TABLE TAB_NOD_EQUIPS (
    OBJECTID INTEGER PRIMARY KEY,
    CURVA_ID INTEGER,
    HMAX DOUBLE,
    idnode TEXT COLLATE NOCASE,
    N INTEGER,
    Node_ID TEXT COLLATE NOCASE,
    NOM TEXT COLLATE NOCASE,
    nomred TEXT COLLATE NOCASE,
    RED TEXT COLLATE NOCASE,
    TIPUS TEXT COLLATE NOCASE
);

CREATE TABLE TAB_Ramals (
    OBJECTID INTEGER PRIMARY KEY,
    rootNodeId INTEGER,
    Red TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    Ramal TEXT COLLATE NOCASE,
    clave_obra TEXT COLLATE NOCASE,
    pkini DOUBLE,
    contratista TEXT COLLATE NOCASE,
    Ramal_Obra TEXT COLLATE NOCASE,
    Ramal_Explota TEXT COLLATE NOCASE,
    Projecte TEXT COLLATE NOCASE,
    Obra TEXT COLLATE NOCASE,
    IDRamalGlobal TEXT COLLATE NOCASE
);

CREATE TABLE Tab_Desagues (
    OBJECTID INTEGER PRIMARY KEY,
    ID INTEGER,
    DN DOUBLE,
    Tub_DintMax DOUBLE,
    Tub_DintMin DOUBLE
);

CREATE TABLE Tab_SeccionesTipo (
    OBJECTID INTEGER PRIMARY KEY,
    Alfa DOUBLE,
    BaseCama DOUBLE,
    ComputaV0 SMALLINT,
    ComputaV1 SMALLINT,
    ComputaV2 SMALLINT,
    ComputaV3 SMALLINT,
    DExtmm DOUBLE,
    H1Extra DOUBLE,
    H2Fija DOUBLE,
    H3Corte DOUBLE,
    HCambioTalude DOUBLE,
    HTotal DOUBLE,
    HTVegetal DOUBLE,
    ID INTEGER,
    LTotalMax DOUBLE,
    Mat1 TEXT COLLATE NOCASE,
    Mat2 TEXT COLLATE NOCASE,
    Mat3 TEXT COLLATE NOCASE,
    Mat4 TEXT COLLATE NOCASE,
    Nom TEXT COLLATE NOCASE,
    PendTalud1 DOUBLE,
    PendTalud2 DOUBLE,
    Recobrimento DOUBLE,
    SobreAnchoBase DOUBLE,
    SobreAnchoTV DOUBLE
);
-- One plain type with the defaults of cTab_SeccionesTipo: "Secciones tipo" adds a type by copying the current one.
INSERT INTO Tab_SeccionesTipo (ID, Nom, DExtmm, HTotal, BaseCama, SobreAnchoBase, Alfa, Recobrimento, HCambioTalude,
    HTVegetal, SobreAnchoTV, PendTalud1, PendTalud2, LTotalMax, H1Extra, H2Fija, H3Corte, Mat1, Mat2, Mat3, Mat4,
    ComputaV0, ComputaV1, ComputaV2, ComputaV3)
    VALUES (1, 'Tipo 1', 100, 2, 0.1, 0.1, 180, 0.1, 1, 0.1, 0.1, 1, 1, 5, 0, 0, 0, '0', '0', '0', '0', 1, 1, 1, 1);

CREATE TABLE Tab_PerfilesConfig (
    OBJECTID INTEGER PRIMARY KEY,
    BoxBaseRasaH DOUBLE,
    BoxCaualesH DOUBLE,
    BoxEscavacionH DOUBLE,
    BoxPendientesH DOUBLE,
    BoxRecobrimentoH DOUBLE,
    BoxTerrenoH DOUBLE,
    BoxTuberiasH DOUBLE,
    dAngVentosas DOUBLE,
    dDistaciaTitulosBarras DOUBLE,
    deltaPksBox DOUBLE,
    dGapGuitarraEjeX DOUBLE,
    DIntReduccionQ DOUBLE,
    DistMinDesagues DOUBLE,
    DistMinVentosas DOUBLE,
    divideHojas SMALLINT,
    dLRadioVentosa DOUBLE,
    FactorY DOUBLE,
    FReduccionCaudal DOUBLE,
    LongitudHojaPK DOUBLE,
    MDT TEXT COLLATE NOCASE,
    PlotOrigenTotsPerfilsX DOUBLE,
    PlotOrigenTotsPerfilsY DOUBLE,
    ProfTubMax DOUBLE,
    ProfTubMin DOUBLE,
    red TEXT COLLATE NOCASE,
    SeparaHHojas DOUBLE,
    SeparaVPerfils DOUBLE,
    TubPendienteMin DOUBLE,
    ZAxisLengthMax DOUBLE,
    ZAxisMajorMultiples DOUBLE,
    ZAxisMinorMultiples DOUBLE
);

CREATE TABLE Tab_Energia (
    OBJECTID INTEGER PRIMARY KEY,
    AnosAmort DOUBLE,
    CosteEBKW DOUBLE,
    CosteEnergia DOUBLE,
    Eficiencia DOUBLE,
    FCosteGlobal DOUBLE,
    interes DOUBLE,
    PINDisponible DOUBLE
);

CREATE TABLE TAB_DensidadPPIs (
    OBJECTID INTEGER PRIMARY KEY,
    DLPPI DOUBLE,
    DNMax DOUBLE,
    Material TEXT COLLATE NOCASE
);

CREATE TABLE TAB_PerfilesTrans_Pks (
    OBJECTID INTEGER PRIMARY KEY,
    IDRamal INTEGER,
    pk DOUBLE,
    RED TEXT COLLATE NOCASE
);

CREATE TABLE TAB_Programas_RI (
    OBJECTID INTEGER PRIMARY KEY,
    ID TEXT COLLATE NOCASE,
    Nom TEXT COLLATE NOCASE,
    Turno INTEGER,
    Red TEXT COLLATE NOCASE,
    S_T TEXT COLLATE NOCASE
);

CREATE TABLE TAB_Turnos_Balsas (
    OBJECTID INTEGER PRIMARY KEY,
    Red TEXT COLLATE NOCASE,
    Turno INTEGER,
    PMin DOUBLE,
    HMax DOUBLE
);

CREATE TABLE TAB_VENTOSAS (
    OBJECTID INTEGER PRIMARY KEY,
    DVentosa TEXT COLLATE NOCASE,
    QinMin_m3h DOUBLE,
    QinMax_m3h DOUBLE,
    Tipo TEXT COLLATE NOCASE
);

-- drippers catalogue (cTab_Goteros)
CREATE TABLE TAB_Goteros (
    OBJECTID INTEGER PRIMARY KEY,
    ID INTEGER,
    Fabricante TEXT COLLATE NOCASE,
    Modelo TEXT COLLATE NOCASE,
    Autocompensante SMALLINT,
    QnLH DOUBLE,
    Material TEXT COLLATE NOCASE,
    Dint DOUBLE,
    Ks DOUBLE,
    DN TEXT COLLATE NOCASE,
    PN TEXT COLLATE NOCASE,
    PMin DOUBLE,
    PMax DOUBLE,
    C DOUBLE,
    Exp DOUBLE,
    Rugosidad DOUBLE,
    C_HW INTEGER
);

-- columns named after cTab_Macizos members
CREATE TABLE Tab_Macizos (
    OBJECTID INTEGER PRIMARY KEY,
    Tipo TEXT COLLATE NOCASE,
    VolMin DOUBLE,
    VolMax DOUBLE
);

CREATE TABLE Tab_Tematicos (
    OBJECTID INTEGER PRIMARY KEY,
    ID INTEGER,
    Orden INTEGER,
    Nombre TEXT COLLATE NOCASE,
    IDRegional TEXT COLLATE NOCASE
);

CREATE TABLE Tab_Tematicos_Lyrs (
    OBJECTID INTEGER PRIMARY KEY,
    ID_Tematico INTEGER,
    LyrFile TEXT COLLATE NOCASE,
    LyrFolder TEXT COLLATE NOCASE,
    TOC_Nombre TEXT COLLATE NOCASE,
    Orden INTEGER,
    LyrUseFolderRed SMALLINT,
    FiltraRed SMALLINT
);

CREATE TABLE Tab_Tematicos_RemoveLayer (
    OBJECTID INTEGER PRIMARY KEY,
    ID_Tematico INTEGER,
    RemoveTOCLayer TEXT COLLATE NOCASE,
    Concatena_red SMALLINT
);

CREATE TABLE Tab_AvanceObra (
    OBJECTID INTEGER PRIMARY KEY,
    IDRamalGlobal TEXT COLLATE NOCASE,
    clave_obra TEXT COLLATE NOCASE,
    red TEXT COLLATE NOCASE,
    IDRamal INTEGER,
    pkIni DOUBLE,
    pkFin DOUBLE,
    Estat TEXT COLLATE NOCASE,
    pk DOUBLE
);

CREATE TABLE Tab_AvanceObra_tuberias (
    OBJECTID INTEGER PRIMARY KEY,
    idramalGlobal TEXT COLLATE NOCASE,
    pkIni DOUBLE,
    pkFin DOUBLE,
    Estat TEXT COLLATE NOCASE,
    tub_material TEXT COLLATE NOCASE,
    id_Seccion INTEGER,
    pk DOUBLE
);

CREATE TABLE TAB_TEMP (
    OBJECTID INTEGER PRIMARY KEY,
    IDNode TEXT COLLATE NOCASE,
    PMin DOUBLE
);

-- copied to the report database; no column is read by the add-in
CREATE TABLE Tab_NomFormulas (
    OBJECTID INTEGER PRIMARY KEY,
    ID INTEGER,
    Nom TEXT COLLATE NOCASE
);

-- copied to the report database; no column is read by the add-in
CREATE TABLE Tab_TiposRed (
    OBJECTID INTEGER PRIMARY KEY,
    ID INTEGER,
    Nom TEXT COLLATE NOCASE
);

-- read from the project geodatabase (cSDO.Clases: g_oGlobals.sGeoPath)
CREATE TABLE TAB_SDO_Defaults (
    OBJECTID INTEGER PRIMARY KEY,
    tabla_SDO TEXT COLLATE NOCASE,
    campo_SDO TEXT COLLATE NOCASE,
    valor TEXT COLLATE NOCASE
);



-- The spatial reference of each feature class, kept by the geodatabase itself (its GDB_ tables are not
-- user tables): SRID is the EPSG code of the class's coordinate system. The template records one projected
-- system for all its classes, 25830 (ETRS89 / UTM zone 30N); a project elsewhere sets its own, e.g.
-- UPDATE GDB_GeomColumns SET SRID = 25831 (zone 31N). A class without a row has no spatial reference.
CREATE TABLE GDB_GeomColumns (
    OBJECTID INTEGER PRIMARY KEY,
    TableName TEXT COLLATE NOCASE UNIQUE,
    FieldName TEXT COLLATE NOCASE,
    SRID INTEGER
);
INSERT INTO GDB_GeomColumns (TableName, FieldName, SRID)
    SELECT m.name, c.name, 25830 FROM sqlite_master m, pragma_table_info(m.name) c
    WHERE m.type = 'table' AND c.name = 'SHAPE' ORDER BY m.name;
