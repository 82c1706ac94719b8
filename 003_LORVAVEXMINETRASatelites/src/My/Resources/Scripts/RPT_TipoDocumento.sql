SELECT t.num_doc, t.TipodeDocumento, t.Nombre, t.EntradaSalida, t.AfectaExistenci, t.GeneraSalida, t.Modificable,
       t.ControldePrecio, t.Relacion1, t.Relacion2, t.NextFolio, t.GeneraPoliza
  FROM INV_TipoDocumentoENC t
 WHERE t.num_doc > 0 AND t.TipodeDocumento = @TPODOC
