CREATE PROCEDURE sp_MaximosyMinimos1(CVEGRP VARCHAR(255), ORDENARX VARCHAR(10))
BEGIN
  -- Reposicion de stock: articulos del grupo (vacio = todos) cuya existencia llego a su minimo o menos;
  -- SOLICITAR es lo que falta para llegar al maximo. FOLIO es el num_doc del articulo. Los parametros
  -- se llaman como los de xINP04001 (@CVEGRP, @ORDENARX), que la llama por nombre.
  SELECT p.num_doc AS FOLIO, p.Clave AS `CLAVE ARTICULO`, p.Descripcion AS `DESCRIPCION ARTICULO`,
         p.Medida AS UNIDAD, IFNULL(p.Exis_TeorU, 0) AS EXISTENCIA, IFNULL(p.CantidadMinima, 0) AS MINIMO,
         IFNULL(p.CantidadMaxima, 0) AS MAXIMO, IFNULL(p.CantidadMaxima, 0) - IFNULL(p.Exis_TeorU, 0) AS SOLICITAR
    FROM EPRODUCTENC p
   WHERE p.num_doc > 0 AND (IFNULL(CVEGRP, '') = '' OR p.Agrupacion1 = CVEGRP)
     AND IFNULL(p.CantidadMaxima, 0) > 0 AND IFNULL(p.Exis_TeorU, 0) <= IFNULL(p.CantidadMinima, 0)
     AND IFNULL(p.CantidadMaxima, 0) - IFNULL(p.Exis_TeorU, 0) > 0
   ORDER BY CASE WHEN ORDENARX = 'C' THEN p.Clave ELSE p.Descripcion END;
END
