CREATE TRIGGER AFECTADOCUMENTO_INSERT BEFORE INSERT ON COM_DocumentoGeneralENC FOR EACH ROW
BEGIN
  -- Un documento nuevo de Compras toma su folio (Documento) del siguiente folio (NextFolio) de su tipo
  -- de documento, que avanza uno. El folio queda tambien en el numero propio del tipo: Orden de Compra
  -- (ID_OC, ID_OCS, ID_OCF, ID_OCD), Requisicion de Compra (ID_RC) o Requisicion (ID_REQ, ID_RA).
  DECLARE vFolio DECIMAL(18,6) DEFAULT NULL;
  DECLARE vCveTipo INT DEFAULT NULL;
  SELECT t.CVE_ENC, t.NextFolio INTO vCveTipo, vFolio FROM COM_TipoDocumentoENC t
   WHERE t.num_doc > 0 AND t.TipodeDocumento = NEW.TipodeDocumento ORDER BY t.num_doc LIMIT 1;
  IF vCveTipo IS NOT NULL THEN
    SET vFolio = IFNULL(vFolio, 0);
    IF vFolio < 1 THEN SET vFolio = 1; END IF;
    UPDATE COM_TipoDocumentoENC SET NextFolio = vFolio + 1 WHERE CVE_ENC = vCveTipo;
    SET NEW.Documento = vFolio;
    IF EXISTS (SELECT 1 FROM COM_Config_GeneralENC c WHERE c.num_doc = 1
                AND NEW.TipodeDocumento IN (c.ID_OC, c.ID_OCS, c.ID_OCF, c.ID_OCD)) THEN
      SET NEW.OrdendeCompra = CAST(CAST(vFolio AS INTEGER) AS CHAR);
    ELSEIF EXISTS (SELECT 1 FROM COM_Config_GeneralENC c WHERE c.num_doc = 1 AND NEW.TipodeDocumento = c.ID_RC) THEN
      SET NEW.NumReqCompra = CAST(CAST(vFolio AS INTEGER) AS CHAR);
    ELSEIF EXISTS (SELECT 1 FROM COM_Config_GeneralENC c WHERE c.num_doc = 1
                    AND NEW.TipodeDocumento IN (c.ID_REQ, c.ID_RA)) THEN
      SET NEW.NumRequisicion = CAST(CAST(vFolio AS INTEGER) AS CHAR);
    END IF;
  END IF;
END
