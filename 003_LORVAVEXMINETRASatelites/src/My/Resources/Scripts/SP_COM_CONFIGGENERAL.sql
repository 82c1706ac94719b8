CREATE PROCEDURE SP_COM_ConfigGeneral()
BEGIN
  -- Configuracion general de Compras.
  SELECT c.num_doc, c.NomEmpresa, c.PorcTolerancia, c.ProvAjuste, c.NombreProveedor, c.DeptoAjustes, c.NombreDepto,
         c.ID_OC, c.ID_REQ, c.ID_RA, c.ID_RC, c.ID_SUR, c.ID_OCS, c.ID_OCF, c.ID_OCD, c.fhaSistema,
         c.TopeDePrecios, c.PreciosConFecha, c.Contabilizar
    FROM COM_Config_GeneralENC c
   WHERE c.num_doc > 0
   ORDER BY c.num_doc;
END
