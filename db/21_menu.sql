-- The menu tree. A child's itemID starts with its parent's; orderDisplay numbers the children of
-- one parent from 1.
DROP TABLE IF EXISTS Menu;
CREATE TABLE Menu (
  itemID VARCHAR(50) NOT NULL PRIMARY KEY,
  parentID VARCHAR(50) NULL,
  itemName VARCHAR(255) NULL,
  command VARCHAR(255) NULL,
  orderDisplay INT NOT NULL DEFAULT 0
);

DROP PROCEDURE IF EXISTS Menu_GetAction;
DROP PROCEDURE IF EXISTS GetAction_ParentID_UserID;
DROP PROCEDURE IF EXISTS GetAction_ItemID;
DROP PROCEDURE IF EXISTS Menu_GetActionByAr;
DROP PROCEDURE IF EXISTS Menu_List;
DROP PROCEDURE IF EXISTS Menu_ListLimit;
DROP PROCEDURE IF EXISTS Menu_AddNew;
DROP PROCEDURE IF EXISTS Menu_Update;
DROP PROCEDURE IF EXISTS Menu_Delete;
DROP PROCEDURE IF EXISTS Menu_GetNewItemIDByParentID;
DROP PROCEDURE IF EXISTS Menu_GetNewOrderDisplayByParentID;
DROP PROCEDURE IF EXISTS Menu_UpdateOrderDisplayForInsert;
DROP PROCEDURE IF EXISTS Menu_UpdateOrderDisplayForRemove;
DROP PROCEDURE IF EXISTS Menu_UpdateOrderDisplayForIncrease;
DROP PROCEDURE IF EXISTS Menu_UpdateOrderDisplayForDecrease;
DROP PROCEDURE IF EXISTS Menu_UpdateByDrapDrop;
DELIMITER //
-- The children of a parent in display order.
CREATE PROCEDURE Menu_GetAction(p_parentID VARCHAR(50))
  SELECT * FROM Menu WHERE parentID = p_parentID ORDER BY orderDisplay //
-- The same, only the items on which, or on an item under which, the user holds an authority.
CREATE PROCEDURE GetAction_ParentID_UserID(p_parentID VARCHAR(50), p_userID VARCHAR(50))
  SELECT m.* FROM Menu m
  WHERE m.parentID = p_parentID
    AND EXISTS (SELECT 1 FROM Authorities a WHERE a.userID = p_userID AND a.itemID LIKE CONCAT(m.itemID, '%'))
  ORDER BY m.orderDisplay //
CREATE PROCEDURE GetAction_ItemID(p_itemID VARCHAR(50))
  SELECT * FROM Menu WHERE itemID = p_itemID //
CREATE PROCEDURE Menu_GetActionByAr(p_command VARCHAR(255))
  SELECT * FROM Menu WHERE command = p_command //
CREATE PROCEDURE Menu_List()
  SELECT * FROM Menu ORDER BY parentID, orderDisplay //
-- The items that run a command: those an authority is given on.
CREATE PROCEDURE Menu_ListLimit()
  SELECT * FROM Menu WHERE command IS NOT NULL AND command <> '' ORDER BY parentID, orderDisplay //
CREATE PROCEDURE Menu_AddNew(p_itemID VARCHAR(50), p_parentID VARCHAR(50), p_itemName VARCHAR(255),
                             p_command VARCHAR(255), p_orderDisplay INT)
  INSERT INTO Menu (itemID, parentID, itemName, command, orderDisplay)
  VALUES (p_itemID, p_parentID, p_itemName, p_command, p_orderDisplay) //
CREATE PROCEDURE Menu_Update(p_itemID VARCHAR(50), p_parentID VARCHAR(50), p_itemName VARCHAR(255),
                             p_command VARCHAR(255), p_orderDisplay INT)
  UPDATE Menu SET parentID = p_parentID, itemName = p_itemName, command = p_command,
    orderDisplay = p_orderDisplay
  WHERE itemID = p_itemID //
CREATE PROCEDURE Menu_Delete(p_itemID VARCHAR(50))
  DELETE FROM Menu WHERE itemID = p_itemID //
-- The highest child code of the parent as a number, no row when it has no child.
CREATE PROCEDURE Menu_GetNewItemIDByParentID(p_parentID VARCHAR(50))
  SELECT itemID FROM Menu WHERE parentID = p_parentID
  ORDER BY CAST(itemID AS UNSIGNED) DESC LIMIT 1 //
-- The highest display order among the parent's children, no row when it has no child.
CREATE PROCEDURE Menu_GetNewOrderDisplayByParentID(p_parentID VARCHAR(50))
  SELECT orderDisplay FROM Menu WHERE parentID = p_parentID ORDER BY orderDisplay DESC LIMIT 1 //
-- Makes room at orderDisplay for an item that comes in there.
CREATE PROCEDURE Menu_UpdateOrderDisplayForInsert(p_parentID VARCHAR(50), p_orderDisplay INT)
  UPDATE Menu SET orderDisplay = orderDisplay + 1
  WHERE parentID = p_parentID AND orderDisplay >= p_orderDisplay //
-- Closes the gap an item leaves at orderDisplay.
CREATE PROCEDURE Menu_UpdateOrderDisplayForRemove(p_parentID VARCHAR(50), p_orderDisplay INT)
  UPDATE Menu SET orderDisplay = orderDisplay - 1
  WHERE parentID = p_parentID AND orderDisplay > p_orderDisplay //
-- Moves the item at oldOrder down to the higher newOrder; those between move up one.
CREATE PROCEDURE Menu_UpdateOrderDisplayForIncrease(p_oldOrder INT, p_newOrder INT, p_parentID VARCHAR(50))
  UPDATE Menu SET orderDisplay = IF(orderDisplay = p_oldOrder, p_newOrder, orderDisplay - 1)
  WHERE parentID = p_parentID AND orderDisplay BETWEEN p_oldOrder AND p_newOrder //
-- Moves the item at oldOrder up to the lower newOrder; those between move down one.
CREATE PROCEDURE Menu_UpdateOrderDisplayForDecrease(p_oldOrder INT, p_newOrder INT, p_parentID VARCHAR(50))
  UPDATE Menu SET orderDisplay = IF(orderDisplay = p_oldOrder, p_newOrder, orderDisplay + 1)
  WHERE parentID = p_parentID AND orderDisplay BETWEEN p_newOrder AND p_oldOrder //
-- Moves an item under a new parent as its last child, with its new code; the items under it take
-- the new code in place of the old at the start of theirs, and the authorities on them follow.
CREATE PROCEDURE Menu_UpdateByDrapDrop(p_itemID VARCHAR(50), p_newItemID VARCHAR(50), p_newParentID VARCHAR(50))
BEGIN
  DECLARE newOrder INT;
  SELECT COALESCE(MAX(orderDisplay), 0) + 1 INTO newOrder FROM Menu WHERE parentID = p_newParentID;
  UPDATE Menu SET parentID = CONCAT(p_newItemID, SUBSTRING(parentID, LENGTH(p_itemID) + 1))
  WHERE parentID LIKE CONCAT(p_itemID, '%');
  UPDATE Menu SET itemID = CONCAT(p_newItemID, SUBSTRING(itemID, LENGTH(p_itemID) + 1))
  WHERE itemID LIKE CONCAT(p_itemID, '%');
  UPDATE Menu SET parentID = p_newParentID, orderDisplay = newOrder WHERE itemID = p_newItemID;
  UPDATE Authorities SET itemID = CONCAT(p_newItemID, SUBSTRING(itemID, LENGTH(p_itemID) + 1))
  WHERE itemID LIKE CONCAT(p_itemID, '%');
END //
DELIMITER ;
