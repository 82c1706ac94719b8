CREATE PROCEDURE SP_CatalogoArticulosXGrupo(pGRP VARCHAR(255), pORDENARX VARCHAR(10))
BEGIN
  -- Catalogo de articulos por grupo (Agrupacion1 = pGRP; vacio = todos los grupos), agrupado por
  -- grupo y ordenado por clave ('C') o por descripcion.
  SELECT p.Agrupacion1 AS GRUPO, g.Descripcion AS `DESCRIPCION GRUPO`, p.Clave AS CLAVE, p.Descripcion AS DESCRIPCION,
         p.Medida AS UNIDAD, p.ValorUnitario AS PRECIO, p.Exis_TeorU AS EXISTENCIA, p.CantidadMinima AS MINIMO, p.CantidadMaxima AS MAXIMO
    FROM EPRODUCTENC p
    LEFT JOIN INV_GruposENC g ON g.num_doc > 0 AND g.Clave = p.Agrupacion1
   WHERE p.num_doc > 0 AND (IFNULL(pGRP, '') = '' OR p.Agrupacion1 = pGRP)
   ORDER BY p.Agrupacion1, CASE WHEN pORDENARX = 'C' THEN p.Clave ELSE p.Descripcion END;
END
