CREATE TRIGGER AfectaRelacion_UPDATE AFTER UPDATE ON INV_DocumentoGeneralENC FOR EACH ROW
-- Cuando cambia el encabezado (cancelacion Estatus 'C', baja logica num_doc negativo, cambio de tipo
-- de documento) cambia lo que aportan sus partidas relacionadas: se quita el efecto que tenian con el
-- encabezado anterior y se aplica el que tienen con el nuevo.
BEGIN
  IF OLD.num_doc <> NEW.num_doc OR IFNULL(OLD.Estatus, '') <> IFNULL(NEW.Estatus, '')
     OR IFNULL(OLD.TipodeDocumento, 0) <> IFNULL(NEW.TipodeDocumento, 0) THEN
    UPDATE EPRODUCTENC p
      INNER JOIN (SELECT d.Codigo,
                         SUM(CASE WHEN OLD.num_doc > 0 AND IFNULL(OLD.Estatus, '') <> 'C' AND tv.AfectaExistenci = 'S'
                                  THEN CASE WHEN tv.EntradaSalida = 'E' THEN -1 ELSE 1 END ELSE 0 END * IFNULL(d.Cantidad, 0)
                           + CASE WHEN NEW.num_doc > 0 AND IFNULL(NEW.Estatus, '') <> 'C' AND tn.AfectaExistenci = 'S'
                                  THEN CASE WHEN tn.EntradaSalida = 'E' THEN 1 ELSE -1 END ELSE 0 END * IFNULL(d.Cantidad, 0)) AS Unidades,
                         SUM(CASE WHEN OLD.num_doc > 0 AND IFNULL(OLD.Estatus, '') <> 'C' AND tv.AfectaExistenci = 'S'
                                  THEN CASE WHEN tv.EntradaSalida = 'E' THEN -1 ELSE 1 END ELSE 0 END * IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0)
                           + CASE WHEN NEW.num_doc > 0 AND IFNULL(NEW.Estatus, '') <> 'C' AND tn.AfectaExistenci = 'S'
                                  THEN CASE WHEN tn.EntradaSalida = 'E' THEN 1 ELSE -1 END ELSE 0 END * IFNULL(d.Cantidad, 0) * IFNULL(d.PrecioUnitario, 0)) AS Importe
                  FROM INV_DocumentoGeneralDET d
                    LEFT JOIN INV_TipoDocumentoENC tv ON tv.TipodeDocumento = OLD.TipodeDocumento AND tv.num_doc > 0
                    LEFT JOIN INV_TipoDocumentoENC tn ON tn.TipodeDocumento = NEW.TipodeDocumento AND tn.num_doc > 0
                  WHERE d.CVE_ENC = NEW.CVE_ENC
                  GROUP BY d.Codigo) m ON m.Codigo = p.Clave
    SET p.Exis_TeorU = IFNULL(p.Exis_TeorU, 0) + m.Unidades,
        p.Exis_TeorC = IFNULL(p.Exis_TeorC, 0) + m.Importe
    WHERE p.num_doc > 0 AND IFNULL(p.AfectaExistencia, 'S') <> 'N';
  END IF;
END
