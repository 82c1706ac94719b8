SELECT c.num_doc, c.NomEmpresa, c.fhaSistema, c.ProvAjuste, c.NombreProveedor, c.DeptoAjustes, c.NombreDepto,
       c.NombreAlmacen, c.TipoAlmacen, c.PorcTolerancia, c.TopeDePrecios, c.ID_EC, c.ID_ED, c.ID_EDI, c.ID_EA, c.ID_ET,
       c.ID_SC, c.ID_SD, c.ID_SA, c.ID_ST, c.CCtIvaAcre, c.CCRetIVA, c.CCRetISR, c.CCRetFlete, c.CCRetIVAxArr,
       c.CCRetISRxArr, c.CDBalance, c.CCIEPS, c.CCTraspaso, c.IdProyectoCompras
  FROM INV_Config_GeneralENC c
 WHERE c.num_doc > 0
 ORDER BY c.num_doc
