CREATE TRIGGER AfectaExistencia_INSERT AFTER INSERT ON INV_DocumentoGeneralDET FOR EACH ROW
BEGIN
  -- Una partida nueva mueve la existencia del articulo (EPRODUCTENC: Exis_TeorU unidades, Exis_TeorC
  -- costo): suma si su tipo de documento es de Entrada, resta si es de Salida. Solo cuentan documentos
  -- vivos (num_doc > 0) no cancelados (Estatus <> 'C') de tipos que afectan existencia, y articulos que
  -- afectan existencia. Las entradas dejan ultimo precio y fecha de entrada; las salidas los de salida.
  DECLARE vCveOrden INT DEFAULT NULL;
  DECLARE vEstatusOrden VARCHAR(255) DEFAULT NULL;
  UPDATE EPRODUCTENC p
    INNER JOIN INV_DocumentoGeneralENC h ON h.CVE_ENC = NEW.CVE_ENC
    INNER JOIN INV_TipoDocumentoENC t ON t.TipodeDocumento = h.TipodeDocumento AND t.num_doc > 0
  SET p.Exis_TeorU = IFNULL(p.Exis_TeorU, 0) + CASE WHEN t.EntradaSalida = 'E' THEN 1 ELSE -1 END * IFNULL(NEW.Cantidad, 0),
      p.Exis_TeorC = IFNULL(p.Exis_TeorC, 0) + CASE WHEN t.EntradaSalida = 'E' THEN 1 ELSE -1 END * IFNULL(NEW.Cantidad, 0) * IFNULL(NEW.PrecioUnitario, 0),
      p.Ult_Prec = CASE WHEN t.EntradaSalida = 'E' THEN IFNULL(NEW.PrecioUnitario, 0) ELSE p.Ult_Prec END,
      p.fha_ent = CASE WHEN t.EntradaSalida = 'E' THEN h.FechaDocumento ELSE p.fha_ent END,
      p.Ult_Prsa = CASE WHEN t.EntradaSalida = 'E' THEN p.Ult_Prsa ELSE IFNULL(NEW.PrecioUnitario, 0) END,
      p.fhaSal = CASE WHEN t.EntradaSalida = 'E' THEN p.fhaSal ELSE h.FechaDocumento END
  WHERE p.num_doc > 0 AND p.Clave = NEW.Codigo AND IFNULL(p.AfectaExistencia, 'S') <> 'N'
    AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C' AND t.AfectaExistenci = 'S';
  -- Si el documento trae Orden de Compra, la partida surte esa orden de Compras: baja la cantidad
  -- faltante de sus partidas con el mismo codigo y la orden queda 'A' (surtida), 'F' (parcial) o 'N'.
  -- Una orden 'N' cuyas partidas aun no tienen faltante lo toma de su Cantidad.
  SET vCveOrden = NULL;
  SELECT o.CVE_ENC, o.Estatus INTO vCveOrden, vEstatusOrden
    FROM INV_DocumentoGeneralENC h
    INNER JOIN COM_DocumentoGeneralENC o ON o.num_doc > 0 AND o.Documento > 0 AND o.Documento = h.OrdendeCompra
   WHERE h.CVE_ENC = NEW.CVE_ENC AND h.num_doc > 0 AND IFNULL(h.Estatus, '') <> 'C'
     AND IFNULL(h.OrdendeCompra, '') NOT IN ('', '0')
     AND o.TipodeDocumento = (SELECT c.ID_OC FROM COM_Config_GeneralENC c WHERE c.num_doc > 0 ORDER BY c.num_doc LIMIT 1)
   ORDER BY o.num_doc DESC LIMIT 1;
  IF vCveOrden IS NOT NULL AND vEstatusOrden IN ('N', 'F', 'A') THEN
    IF vEstatusOrden = 'N' THEN
      UPDATE COM_DocumentoGeneralDET od SET od.CantFaltante = od.Cantidad
       WHERE od.CVE_ENC = vCveOrden AND IFNULL(od.CantFaltante, 0) = 0;
    END IF;
    UPDATE COM_DocumentoGeneralDET od SET od.CantFaltante = IFNULL(od.CantFaltante, 0) - IFNULL(NEW.Cantidad, 0)
     WHERE od.CVE_ENC = vCveOrden AND od.Codigo = NEW.Codigo;
    UPDATE COM_DocumentoGeneralENC o
       SET o.Estatus = CASE WHEN NOT EXISTS (SELECT 1 FROM COM_DocumentoGeneralDET od WHERE od.CVE_ENC = vCveOrden AND IFNULL(od.CantFaltante, 0) <> 0) THEN 'A'
                            WHEN NOT EXISTS (SELECT 1 FROM COM_DocumentoGeneralDET od WHERE od.CVE_ENC = vCveOrden AND IFNULL(od.CantFaltante, 0) <> IFNULL(od.Cantidad, 0)) THEN 'N'
                            ELSE 'F' END
     WHERE o.CVE_ENC = vCveOrden;
  END IF;
END
