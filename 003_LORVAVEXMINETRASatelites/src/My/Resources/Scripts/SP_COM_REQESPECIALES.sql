CREATE PROCEDURE SP_COM_ReqEspeciales(pFHAINI DATETIME, pFHAFIN DATETIME, pTPOREQ VARCHAR(255))
BEGIN
  -- Requisiciones por prioridad: las requisiciones (tipos ID_REQ, ID_RA, ID_RC de COM_Config_GeneralENC)
  -- con Prioridad = pTPOREQ entre pFHAINI y pFHAFIN, una fila por partida.
  SELECT h.num_doc, h.Documento, h.NumRequisicion, h.NumReqCompra, h.FechaDocumento, h.FechaEntrega,
         h.ClaveDepartamen, h.NombreDepartame, h.Prioridad, h.Estatus, d.Codigo, d.Descripcion, d.Cantidad, d.Notas
    FROM COM_DocumentoGeneralENC h
    INNER JOIN COM_Config_GeneralENC c ON c.num_doc = 1 AND h.TipodeDocumento IN (c.ID_REQ, c.ID_RA, c.ID_RC)
    LEFT JOIN COM_DocumentoGeneralDET d ON d.CVE_ENC = h.CVE_ENC
   WHERE h.num_doc > 0 AND h.Prioridad = pTPOREQ
     AND h.FechaDocumento >= DATE(pFHAINI) AND h.FechaDocumento < DATE_ADD(DATE(pFHAFIN), INTERVAL 1 DAY)
   ORDER BY h.FechaDocumento, h.num_doc, d.idDet;
END
