<?php
// Stand-in for the CRM web service: the user's row as a JSON array.
require 'db.php';
$statement = $db->prepare('SELECT * FROM users WHERE id = ?');
$statement->bind_param('s', $_GET['uid']);
$statement->execute();
echo json_encode($statement->get_result()->fetch_all(MYSQLI_ASSOC));
