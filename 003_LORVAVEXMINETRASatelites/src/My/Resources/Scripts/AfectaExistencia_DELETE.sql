CREATE TRIGGER AfectaExistencia_DELETE AFTER DELETE ON INV_DocumentoGeneralDET FOR EACH ROW
BEGIN
  -- Al borrar una partida se deshace lo que hizo AfectaExistencia_INSERT: su movimiento de existencia
  -- y lo que surtio de la Orden de Compra relacionada.
  DECLARE vCveOrden INT DEFAULT NULL;
  DECLARE vEstatusOrden VARCHAR(255) DEFAULT NULL;
  UPDATE EPRODUCTENC p
    INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = OLD.CVE_ENC
    INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0
  SET p.Exis_TeorU = IFNULL(p.Exis_TeorU, 0) - CASE WHEN t.EntradaSalida = 'E' THEN 1 ELSE -1 END * IFNULL(OLD.Cantidad, 0),
      p.Exis_TeorC = IFNULL(p.Exis_TeorC, 0) - CASE WHEN t.EntradaSalida = 'E' THEN 1 ELSE -1 END * IFNULL(OLD.Cantidad, 0) * IFNULL(OLD.PrecioUnitario, 0)
  WHERE p.num_doc > 0 AND p.Clave = OLD.Codigo AND IFNULL(p.AfectaExistencia, 'S') <> 'N'
    AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C' AND t.AfectaExistenci = 'S';
  SET vCveOrden = NULL;
  SELECT o.CVE_ENC, o.Estatus INTO vCveOrden, vEstatusOrden
    FROM INV_DocumentoGeneralENC h
    INNER JOIN COM_DocumentoGeneralENC o ON o.num_doc > 0 AND o.Documento > 0 AND o.Documento = h.OrdendeCompra
   WHERE h.CVE_ENC = OLD.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
     AND IFNULL(h.OrdendeCompra, '') NOT IN ('', '0')
     AND o.TipodeDocumento = (SELECT c.ID_OC FROM COM_Config_GeneralENC c WHERE c.num_doc > 0 ORDER BY c.num_doc LIMIT 1)
   ORDER BY o.num_doc DESC LIMIT 1;
  IF vCveOrden IS NOT NULL AND vEstatusOrden IN ('N', 'F', 'A') THEN
    UPDATE COM_DocumentoGeneralDET od SET od.CantFaltante = IFNULL(od.CantFaltante, 0) + IFNULL(OLD.Cantidad, 0)
     WHERE od.CVE_ENC = vCveOrden AND od.Codigo = OLD.Codigo;
    UPDATE COM_DocumentoGeneralENC o
       SET o.Estatus = CASE WHEN NOT EXISTS (SELECT 1 FROM COM_DocumentoGeneralDET od WHERE od.CVE_ENC = vCveOrden AND IFNULL(od.CantFaltante, 0) <> 0) THEN 'A'
                            WHEN NOT EXISTS (SELECT 1 FROM COM_DocumentoGeneralDET od WHERE od.CVE_ENC = vCveOrden AND IFNULL(od.CantFaltante, 0) <> IFNULL(od.Cantidad, 0)) THEN 'N'
                            ELSE 'F' END
     WHERE o.CVE_ENC = vCveOrden;
  END IF;
END
